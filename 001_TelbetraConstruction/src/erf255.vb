' Computes where the posts (P) and transoms (R) of a construction lie, and writes the resulting
' start and end coordinates into the shared profile table BS1prs. MBPF_Richtung is the entry
' point. It marks every profile that is still unaligned. It then repeatedly runs MBPF_teilung for
' posts and transoms. MBPF_teilung takes reference values from MBPF_GrenzwertBezug, builds a
' doubly linked list of division parts, and lets MBPF_TeilungAuswerten spread the distance over
' those parts. The computed coordinates are passed on to every profile on the same line through
' MBPF_gleichsenkrecht and MBPF_gleichwaagrecht. Profiles that are still open are aligned from
' their corners, and their end points are then computed. Z-profile and special adjustments follow
' at the end. Each routine saves the shared error marker csFehlerzeile, sets it to klModulID plus
' its own even offset, and restores the saved value before every return, so the marker always
' names the routine that is running.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility

Public Module erf255
    ' Vorzeichen (-1, 0, 1) wie VB6 Sgn.
    Private Function Sgn(ByVal peWert As Double) As Integer
        ' Math.Sign on a Double yields -1, 0 or 1. MBPF_BruecheSummieren uses this to pick the
        ' branch for the smaller, equal or larger denominator.
        Return System.Math.Sign(peWert)
    End Function
    '------------------------------------------------------------------
    ' erf255.BAS - Teilungen
    '------------------------------------------------------------------
    ' Programm/Modul erstellt am : 21.09.93
    '------------------------------------------------------------------
    ' Letzte Aenderung am: 21.12.99
    '------------------------------------------------------------------

    Private Const klModul As Short = 6085     'Modulnummer (für Fehlererfassung), eindeutige Bezeichnung und Identifikation des Modules
    ''' <summary>
    ''' Base of the error marker. Routines add their own offset to it: 2 for the glass deduction, 4
    ''' for the axis check, and so on up to 58. A value such as 6085046 therefore identifies
    ''' MBPF_TeilungAuswerten.
    ''' </summary>
    Private Const klModulID As Integer = 6085000


    ''' <summary>
    ''' Division-type codes, stored as one character in prsutlg.teilung. Callers compare them as
    ''' strings, so a check like "&gt;= ksFluegellichtteilung" is true for "3", "4" and "6" and
    ''' false for "1" and "2".
    ''' </summary>
    Private Const ksAchsteilung As Char = "1"c
    Private Const ksRahmenlichtteilung = "2"
    Private Const ksFluegellichtteilung As Char = "3"c
    Private Const ksSprossenteilung = "4"
    Private Const ksFluegelaussenteilung = "6"



    ''' <summary>
    ''' Returns the amount to add to a division boundary so that it refers to the glass of a sash
    ''' side instead of the profile axis. The result starts from the side width, subtracts the sash
    ''' or stulp einstand, and adds the inlay widths. The caller applies it with a +1 or -1 sign.
    ''' </summary>
    Public Function MBPF_AbzugGlasteilung(ByRef piPnr As Short, ByRef piFeldNr As Short, ByRef piFeldSeite As Short) As Single
        '
        ' liefert Abzug fuer Glasteilung
        ' Uebergabeparameter: Profilnummer innerhalb der Prs-Tabelle
        '                     Feldnr innerhalb der Feldueb
        '                     Feldseitennr innerhalb der Bs1felds
        '
        Dim iMerkFehlerzeile As Integer         '5.12.95
        ' Saves the caller's error marker, so it can be restored before the function returns.
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 2 '5.12.95

        Dim iFlaeche As Short, eAbzug As Single
        Dim bWithFalzKZ As Boolean, bWithStulp As Boolean, bWithStulpAufgang As Boolean

        ' In axis-dimension mode (achsmass <> 0) no glass deduction applies, and the function
        ' returns 0.
        If CSaftmerk.achsmass = 0 Then
            ' If bit 64 of the field's hz flag is set, the einstand and inlay terms are skipped.
            ' Only the side's einlbr is then added to the starting 0.
            bWithFalzKZ = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 0
            eAbzug = 0
            If bWithFalzKZ = True Then

                ' The stulp checks run only if bit 1 or bit 2 of hz is set. Otherwise both stulp
                ' flags stay False and the plain sash einstand is used.
                If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
                    '/* Keine Flächenüberlappung nur Anpressung   */

                    If (Asc_C(BSurfelds(BS1felds(piFeldSeite).snr).kz) And 128) = 128 Then
                        '// Stulp vorhanden
                        bWithStulp = True
                    End If

                    ' A result of 2 from ALLG_StulpAufgang selects the formula that subtracts the
                    ' coupling value of the main profile's second rebate entry, instead of the
                    ' sash einstand.
                    If ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, BS1felds(piFeldSeite).snr) = 2 Then
                        bWithStulpAufgang = True
                    End If

                End If

                ' Starts from the width of the field side. For example, a width of 20 with a sash
                ' einstand of 12 and inlays of 3 gives 20 - 12 + 3 = 11, plus einlbr.
                eAbzug = BS1felds(piFeldSeite).breite
                ' Wood and wood-aluminium sides take their einstand from the STDH functions. All
                ' other materials use STDK_EinstandFluegel with flags that depend on the stulp
                ' case.
                If CSaftmerk.material.IsWoodOrWoodAluminum Then
                    '/* Holzfalz                 */
                    iFlaeche = BS1felds(piFeldSeite).iStdA '/* Einstand des Feldes x */

                    If bWithStulp = True Then
                        '/* Stulpfeld      */
                        eAbzug = eAbzug - STDH_EinstandStulp(piFeldSeite)
                    Else
                        eAbzug = eAbzug - STDH_EinstandFluegel(piFeldSeite)
                    End If
                ElseIf bWithStulp = True Then
                    ' For non-wood stulp sides, the main-profile index is read through the
                    ' profile's standard pointer and SSKhpv.iPtrHP. Half of that profile's width
                    ' is added.
                    iFlaeche = SSKhpv(BS1prs(piPnr).stdptr).iPtrHP

                    If bWithStulpAufgang = True Then
                        ' Example: side width 20, main-profile width 60 and coupling value 8 give
                        ' 20 + 30 - 8 = 42 before the inlays are added.
                        eAbzug = eAbzug + SSKhp(iFlaeche).eBreite / 2 - SSKhpfakz(SSKhp(iFlaeche).iPtrFalzKz(2)).eKpEkoppl
                    Else
                        eAbzug = eAbzug + SSKhp(iFlaeche).eBreite / 2 - STDK_EinstandFluegel(piFeldSeite, True, False, False, False)
                    End If
                Else
                    eAbzug = eAbzug - STDK_EinstandFluegel(piFeldSeite, False, False, False, False)
                End If

                ' The inlay width of the side's frame is added after the einstand, whatever
                ' material branch was taken.
                eAbzug = eAbzug + MBBE_EinlegerBreite(1, BS1felds(piFeldSeite).snr, BS1fz, BS1bldfelds, BS1bldfeldsteil, False, 0, 0, 0, False)
            End If

            ' einlbr is added even when the rebate flag skipped every other term. A field with bit
            ' 64 set therefore returns only einlbr.
            eAbzug = eAbzug + BS1felds(piFeldSeite).einlbr

            MBPF_AbzugGlasteilung = eAbzug

        Else
            MBPF_AbzugGlasteilung = 0
        End If


        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Function

    ''' <summary>
    ''' Returns True when the axis table must be rebuilt because at least one entry asks for an axis
    ''' dimension during a light division. Only division types 2 to 4 qualify, and only entries 1 to
    ''' piAnz are checked. piAnz = 0 returns False.
    ''' </summary>
    Public Function MBPF_AchsmassBeiLicht(ByRef piTeilung As Short, ByRef piAnz As Short, ByRef ptVtab() As prsutlg) As Boolean
        '
        ' liefert Kennzeichen ob Achsmass bei Achsmaßteilung geliefert werden muss
        '
        Dim i As Short
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 4 '5.12.95


        MBPF_AchsmassBeiLicht = False
        If piTeilung > 1 And piTeilung < 5 Then
            For i = 1 To piAnz
                ' The first entry locked with "A" is enough to decide the result, so the loop
                ' stops there.
                If ptVtab(i).sperre = "A" Then
                    MBPF_AchsmassBeiLicht = True
                    Exit For
                End If
            Next i

        End If
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Function
    ''' <summary>
    ''' Adds two fractions written as "n/n" and returns the sum as "n/n". The result is not reduced.
    ''' A string without "/" counts as absent: if both are absent the result is "", and if only one
    ''' is present it is returned as parsed.
    ''' </summary>
    Public Function MBPF_BruecheSummieren(ByVal psBruch1 As String, ByVal psBruch2 As String) As String
        '----------------------------------------------------------------- 
        ' Summiert zwei Brüche und erzeugt GemeinsamenNenner 
        '
        ' übergabeparameter : psBruch1    = bestehender Bruch in der Form n/n
        '                     psBruch2    = zu addierender Bruch in der Form n/n
        '
        '----------------------------------------------------------------- 

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 6 '5.12.95


        Dim intPosSeparator, intPosSeparator2 As Short,
            intFaktor As Integer,
            intZaehler(2) As Short,
            intNenner(2) As Short


        '  Trennung des Bruches in Zähler und Nenner  
        intPosSeparator = InStr(psBruch1, "/")  '  Position Separator (in aktuell bestener Notation)  
        ' Val reads the leading numeric part. With "3/8", for example, the denominator becomes 8
        ' and the numerator 3. A non-numeric part becomes 0.
        If intPosSeparator > 0 Then  '
            intNenner(1) = Val(Mid(psBruch1, intPosSeparator + 1))  '  Extrahieren des Nenners 
            intZaehler(1) = Val(Left(psBruch1, intPosSeparator - 1))  '  Extrahieren des Zähler 
        End If


        '  Trennung des NEUEN Bruches in Zähler und Nenner  
        intPosSeparator2 = InStr(psBruch2, "/")  '  Position Separator (in aktuell bestener Notation)  
        If intPosSeparator2 > 0 Then  '
            intNenner(2) = Val(Mid(psBruch2, intPosSeparator2 + 1))  '  Extrahieren des Nenners 
            intZaehler(2) = Val(Left(psBruch2, intPosSeparator2 - 1))  '  Extrahieren des Zähler 
        End If

        ' Both inputs lack a separator, so there is nothing to add.
        If intPosSeparator = 0 And intPosSeparator2 = 0 Then
            MBPF_BruecheSummieren = ""

        ElseIf intPosSeparator = 0 Then
            ' Only the second fraction is present. It is rebuilt from its parsed parts, so "03/8"
            ' comes back as "3/8".
            MBPF_BruecheSummieren = intZaehler(2) & "/" & intNenner(2)

        ElseIf intPosSeparator2 = 0 Then
            MBPF_BruecheSummieren = intZaehler(1) & "/" & intNenner(1)

        Else

            ' mal nenner und zähler sonst, gemeinsamen nenner finden (vereinfachen geht auch) 

            Select Case Sgn(intNenner(1) - intNenner(2))
                ' The first denominator is smaller. If it divides the second, the second is kept.
                ' For example, "1/4" + "3/8": 8 Mod 4 = 0, the factor is 2, and the result is 3 +
                ' 2*1 = 5, giving "5/8".
                Case -1
                    If intNenner(2) Mod intNenner(1) = 0 Then
                        intFaktor = intNenner(2) \ intNenner(1)
                        intNenner(0) = intNenner(2)
                        intZaehler(0) = intZaehler(2) + intFaktor * intZaehler(1)
                    Else
                        ' If neither divides the other, the product of the denominators is used.
                        ' For example, "1/4" + "1/3" gives 4*3 = 12 and 3*1 + 4*1 = 7, so "7/12".
                        intNenner(0) = intNenner(1) * intNenner(2)
                        intZaehler(0) = intNenner(2) * intZaehler(1) + intNenner(1) * intZaehler(2)

                    End If

                    '  Nenner sind gleich  
                Case 0
                    ' Equal denominators add the numerators directly, so "1/6" + "1/6" gives "2/6"
                    ' without reduction.
                    intNenner(0) = intNenner(1)
                    intZaehler(0) = intZaehler(1) + intZaehler(2)

                Case 1
                    ' Mirror of the smaller-denominator case. For example, "3/8" + "1/4": 8 Mod 4
                    ' = 0, the factor is 2, and 3 + 2*1 = 5 gives "5/8".
                    If intNenner(1) Mod intNenner(2) = 0 Then
                        intFaktor = intNenner(1) \ intNenner(2)
                        intNenner(0) = intNenner(1)
                        intZaehler(0) = intZaehler(1) + intFaktor * intZaehler(2)
                    Else
                        intNenner(0) = intNenner(1) * intNenner(2)
                        intZaehler(0) = intNenner(2) * intZaehler(1) + intNenner(1) * intZaehler(2)

                    End If

            End Select


            ' The Short values are joined as plain integers. Callers then check the string length
            ' to catch results that are too long.
            MBPF_BruecheSummieren = intZaehler(0) & "/" & intNenner(0)
        End If

        csFehlerzeile = iMerkFehlerzeile '5.12.95


    End Function
    ''' <summary>
    ''' Returns the 1-based index of the first plane in ptEbene whose rogr equals piKoord. If no
    ''' plane matches, the function default 0 is returned. Callers add 1 to get the plane that
    ''' follows the profile.
    ''' </summary>
    Public Function MBPF_ebeneausPR(ByRef piKoord As Short, ByRef piAnzEb As Short, ByRef ptEbene() As VermEbene) As Short
        '
        '/*-----------------------------------------------*/
        '/*       Ebene aus Profilrecord entnehmen        */
        '/*-----------------------------------------------*/
        '
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 8 '5.12.95


        Dim i As Short

        For i = 1 To piAnzEb
            If piKoord = ptEbene(i).rogr Then
                MBPF_ebeneausPR = i
                csFehlerzeile = iMerkFehlerzeile '5.12.95

                Exit Function
            End If
        Next i
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Function


    ''' <summary>
    ''' Determines the corner number at which a division line meets a plane. It walks the elements
    ''' of one plane's slice in ebenet, either forwards or backwards. The first element that is not
    ''' of type "V", or that is a group or crossing element, decides the result. If no element
    ''' decides, 0 is returned.
    ''' </summary>
    Public Function MBPF_eckebestimmen(ByRef psKz As String, ByRef psRi As String, ByRef psLage As String, ByRef piPnr As Short, ByRef piGrzWert As Short, ByRef ptEbene As VermEbene) As Short
        '
        '/*-----------------------------------------------*/
        '/*       Eckennummer bestimmen                   */
        '/*-----------------------------------------------*/
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95

        csFehlerzeile = klModulID + 10 '5.12.95


        Dim i As Short, j As Short,
            i2 As Short,
            iEb As Short,
            iStart As Short, iEnde As Short, iSchrittw As Short, iZaehl As Short

        ' Finds the first element in the slice (offset uptr) whose koord equals the boundary
        ' value. If none matches, iStart stays 0 and the walk below starts at index 0.
        For i = 1 To ptEbene.anzahl
            If ebenet(ptEbene.uptr + i).koord = piGrzWert Then
                iStart = i
                Exit For

            End If
        Next i
        ' Direction "Z" walks back towards element 1. Any other direction walks forward to the
        ' last element of the plane.
        If psRi = "Z" Then
            iEnde = 1
            iSchrittw = -1
        Else
            iEnde = ptEbene.anzahl
            iSchrittw = 1

        End If
        For i = iStart To iEnde Step iSchrittw
            With ebenet(ptEbene.uptr + i)
                ' A non-"V" element ends the search. The key joins kind, direction and position.
                ' For example, "P"+"V"+" " gives "PV ", which returns the profile's first corner
                ' nr1. "PZ " returns nr2, and transoms ("R") use the opposite mapping.
                If .typ <> "V" Then
                    Select Case psKz & psRi & psLage
                        Case "PV "
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "PVA"
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "PVE"
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "RZ "
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "RZA"
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "RZE"
                            MBPF_eckebestimmen = prstab(piPnr).nr1

                        Case "PZ "
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        Case "PZA"
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        Case "PZE"
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        Case "RV "
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        Case "RVA"
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        Case "RVE"
                            MBPF_eckebestimmen = prstab(piPnr).nr2

                        ' Border kinds X and Y return the fixed values 0 or 255, depending on
                        ' direction and position. Any key not listed leaves the result at 0.
                        Case "XVA"
                            MBPF_eckebestimmen = 0

                        Case "XZE"
                            MBPF_eckebestimmen = 0

                        Case "YZA"
                            MBPF_eckebestimmen = 0

                        Case "YVE"
                            MBPF_eckebestimmen = 0

                        Case "XVE"
                            MBPF_eckebestimmen = 255

                        Case "XZA"
                            MBPF_eckebestimmen = 255

                        Case "YZE"
                            MBPF_eckebestimmen = 255

                        Case "YVA"
                            MBPF_eckebestimmen = 255

                    End Select


                    ' The marker is restored before this early return, because the element has
                    ' decided the result even when no case matched.
                    csFehlerzeile = iMerkFehlerzeile '5.12.95
                    Exit Function

                End If
                '
                ' jetzt muss wohl ein Gruppen- oder Schnittpunkt vorliegen


                If ((.merkmal = "j" Or .merkmal = "s")) Then


                    ' For a group or crossing element, nrs names the other profile at that point.
                    iEb = .nrs
                    ' For posts and transoms, the corner searched for is the first one in eckentab
                    ' that has two "P" entries, each naming either piPnr or that other profile.
                    ' The second such entry fixes the corner index.
                    If psKz = "P" Or psKz = "R" Then  'Pfosten, Riegel

                        For i2 = 1 To anzeck

                            iZaehl = 0
                            For j = 1 To eckentab(i2).anz
                                If eckentab(i2).zutr(j).kenn = "P" Then
                                    If eckentab(i2).zutr(j).nr = piPnr Or eckentab(i2).zutr(j).nr = iEb Then
                                        iZaehl = iZaehl + 1

                                        If iZaehl = 2 Then

                                            MBPF_eckebestimmen = i2


                                            csFehlerzeile = iMerkFehlerzeile '5.12.95
                                            Exit Function


                                        End If
                                    End If
                                End If
                            Next j
                        Next i2
                    Else

                        ' For border kinds, the other profile's own corners are used. "XA" and
                        ' "YE" take nr1, while "XE" and "YA" take nr2.
                        Select Case psKz & psLage
                            Case "XA", "YE"

                                MBPF_eckebestimmen = prstab(iEb).nr1

                            Case "XE", "YA"

                                MBPF_eckebestimmen = prstab(iEb).nr2

                        End Select

                        csFehlerzeile = iMerkFehlerzeile '5.12.95
                        Exit Function

                    End If
                End If
            End With


        Next i
        ' No deciding element was found in the walk, so the function result stays 0.
        csFehlerzeile = iMerkFehlerzeile '5.12.95


    End Function


    ''' <summary>
    ''' Finds the sash field that covers a given pair of planes, and the side of that field that
    ''' belongs to frame piZwNr. It returns the field's first system pointer, or 0. piFeldNr and
    ''' piFeldSeite are set through ByRef, so callers can compute glass or sash deductions for that
    ''' side.
    ''' </summary>
    Public Function MBPF_FlgSystemAusUpdate(ByRef psWas As String, ByRef psKz As String, ByRef psLage As String, ByRef piZwNr As Short, ByRef piWaagEbene As Short, ByRef piSenkEbene As Short, ByRef piFeldNr As Short, ByRef piFeldSeite As Short) As Short
        '-----------------------------------------------------------------
        ' Ermitteln der Flügelseite in einem Sonderbild
        '
        ' übergabeparameter : psWas        = Pfosten/Riegelunterscheidung
        '                     psKz         = Teilung links oder rechts
        '                     psLage       = Teilung außen oder innen
        '                     piZwNR       = Rahmennummer innerhalb der Zwbld
        '                     piWaagEbene  = waagerechte Ebene des Rahmens
        '                     piSenkEbene  = senkrechte Ebene des Rahmens
        '                     piFeldNr     = Nummer des Feldes innerhalb Feldüb
        '                     piFeldSeite0 = Nummer der Seite innerhalb Feld0
        '         returnwert: Systempointer des Feldes, 0 wenn keine Flügelseite gefunden
        '-----------------------------------------------------------------

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 12 '5.12.95


        Dim i As Short, j As Short, iFntmp As Short, iFmtmp As Short, iAnz As Short, iBneu As Short,
            iBantmp As Short,
            iEb As Short, iSn As Short
        Dim iTmp(1) As Short               '/* Aufnahme Snr  */

        ' The outputs are reset first, so a caller sees 0 for the field and side when nothing
        ' matches.
        MBPF_FlgSystemAusUpdate = 0
        iAnz = 0
        piFeldNr = 0
        ' Lesen des Feldes
        For i = 1 To BSz.feldupd
            ' The first field update whose horizontal plane range contains piWaagEbene and whose
            ' vertical plane range contains piSenkEbene is taken.
            If (Asc_C(BSfeldupd(i).webvon) <= piWaagEbene And piWaagEbene <= Asc_C(BSfeldupd(i).webbis)) AndAlso (Asc_C(BSfeldupd(i).sebvon) <= piSenkEbene And piSenkEbene <= Asc_C(BSfeldupd(i).sebbis)) Then
                piFeldNr = i
                MBPF_FlgSystemAusUpdate = BSfeldupd(i).sysptr(1)
                iEb = BSfeldupd(i).sysptr(1)
                Exit For

            End If
        Next i
        ' With no field, or a field whose first system pointer is 0, there is no side to return.
        If piFeldNr = 0 Or iEb = 0 Then

            csFehlerzeile = iMerkFehlerzeile '5.12.95
            Exit Function

        End If
        ' Sides store the frame number of a profile frame plus 1000. Kinds that sort before "X"
        ' ("P", "R") are therefore compared with piZwNr + 1000, while the border kinds "X" and "Y"
        ' use the plain number.
        iBneu = piZwNr
        If psWas < "X" Then
            iBneu = piZwNr + 1000
        End If
        piFeldSeite = 0

        ' The walk starts at the field's first side. If that side has bit 4 of kz set, it first
        ' steps to the successor that Nachfolgerflg gives, and uses that side as both the start
        ' and the stop mark of the ring.
        iFntmp = BSfeldueb(piFeldNr).fptr(1)
        iFmtmp = iFntmp

        If (Asc_C(BS1felds(iFmtmp).kz) And 4) = 4 Then
            iFmtmp = Nachfolgerflg(iFmtmp, 4, BS1felds, False)
            iFntmp = iFmtmp

        End If


        ' Goes round the ring of sides until it reaches the start side again. Each side whose
        ' original frame equals iBneu is collected in iTmp.
        Do

            If BSurfelds(BS1felds(iFmtmp).snr).snr > 0 Then
                ' Original numbers above 1000 are compared as they are. Lower numbers are first
                ' mapped through BS1bld to their frame number.
                If BSurfelds(BS1felds(iFmtmp).snr).snr > 1000 Then
                    iBantmp = BSurfelds(BS1felds(iFmtmp).snr).snr
                Else
                    iBantmp = BS1bld(BSurfelds(BS1felds(iFmtmp).snr).snr).snr
                End If
            End If
            If iBantmp = iBneu Then
                iAnz = iAnz + 1
                ' iTmp grows by one slot per match, and its slot 0 stays unused.
                ReDim Preserve iTmp(iAnz)
                iTmp(iAnz) = iFmtmp

            End If

            iFmtmp = Nachfolgerflg(iFmtmp, 4, BS1felds, False)
        Loop While iFmtmp <> iFntmp
        '
        Select Case iAnz
            Case 0

                MBPF_FlgSystemAusUpdate = 0

                csFehlerzeile = iMerkFehlerzeile '5.12.95
                Exit Function

            Case 1

                piFeldSeite = iTmp(1)

                csFehlerzeile = iMerkFehlerzeile '5.12.95
                Exit Function

            Case Else

                piFeldSeite = iTmp(1)

        End Select

        ' For a post division, the two corners come from the vertical plane at the horizontal
        ' plane's lower and upper bound. A left ("L") division takes the start corner walking back
        ' from lugr and the end corner walking forward from rogr. A right division swaps these.
        If psWas = "P" Or psWas = "X" Then
            ' Pfosten wird geteilt
            If psKz = "L" Then '/* Links        */
                With ebenew(piWaagEbene)
                    iEb = MBPF_eckebestimmen(psWas, "Z", psLage, piZwNr, .lugr, ebenes(piSenkEbene))
                    iSn = MBPF_eckebestimmen(psWas, "V", psLage, piZwNr, .rogr, ebenes(piSenkEbene))
                End With
            Else
                With ebenew(piWaagEbene)
                    iEb = MBPF_eckebestimmen(psWas, "V", psLage, piZwNr, .rogr, ebenes(piSenkEbene))
                    iSn = MBPF_eckebestimmen(psWas, "Z", psLage, piZwNr, .lugr, ebenes(piSenkEbene))
                End With
            End If

        Else ' Riegel wird geteilt
            ' For a transom division, the same corner lookup runs along the horizontal plane,
            ' bounded by the vertical plane. Here the left case starts from rogr.
            If psKz = "L" Then '/* Links        */

                With ebenes(piSenkEbene)
                    iEb = MBPF_eckebestimmen(psWas, "V", psLage, piZwNr, .rogr, ebenew(piWaagEbene))
                    iSn = MBPF_eckebestimmen(psWas, "Z", psLage, piZwNr, .lugr, ebenew(piWaagEbene))
                End With
            Else

                With ebenes(piSenkEbene)
                    iEb = MBPF_eckebestimmen(psWas, "Z", psLage, piZwNr, .lugr, ebenew(piWaagEbene))
                    iSn = MBPF_eckebestimmen(psWas, "V", psLage, piZwNr, .rogr, ebenew(piWaagEbene))
                End With
            End If
        End If
        '/*---- Schleife über die gefundenen Flügelseiten  ----*/
        For j = 1 To iAnz
            With BS1felds(iTmp(j))
                ' The side whose start and end corners both match is chosen. If none matches, the
                ' first collected side stays in piFeldSeite.
                If Asc_C(.anfecke) = iEb And Asc_C(.endecke) = iSn Then

                    piFeldSeite = iTmp(j)

                    Exit For
                End If
            End With
        Next j

        csFehlerzeile = iMerkFehlerzeile

    End Function


    ''' <summary>
    ''' Moves every vertical profile whose pixel x position equals piPixKoord to the x value
    ''' peKoord. Each such profile gets a vertical span from y 0 to 100000 and is marked as aligned.
    ''' Only profiles whose end coordinates are still open are touched. With piPnr = 0, no
    ''' corner-seat check applies.
    ''' </summary>
    Public Sub MBPF_gleichsenkrecht(ByRef piPnr As Short, ByRef peKoord As Single, ByRef piPixKoord As Short, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean)
        '
        ' alle senkrechten Profile, die identisch zu Profil piPnr liegen, bekommen diese Werte 
        ' übergabeparameter PNr laufende Profilnr, px-Koord, Markierung für Anfende, Markierung für Richt
        '                     PNr
        '
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 14 '5.12.95


        Dim i As Short, iMerkKZ32 As Short

        Dim bInsert As Boolean
        Dim sL, sR As String

        sL = "" : sR = ""

        ' sR holds the reference profile's corner seat, which MBPF_SitzinEcke returns as "F", "X"
        ' or a blank. With piPnr = 0 it stays a blank, and no pair can be blocked.
        sR = " "
        If piPnr > 0 Then
            sR = MBPF_SitzinEcke(piPnr)
            ' Keeps bits 8 and 16 of the reference profile's kz, so they can be copied to partners
            ' whose seat is also "F".
            iMerkKZ32 = Asc_C(BS1prs(piPnr).kz) And (8 + 16)
        End If
        For i = 1 To anzprs
            If pbNochNichtAnfende(i) = True Then
                ' Odd kode values below 7 are the vertical profiles. Kode 7, the slanted profiles,
                ' is left out.
                If prstab(i).kode Mod 2 = 1 And prstab(i).kode < 7 Then
                    If prstab(i).ax = piPixKoord Then
                        bInsert = True
                        If piPnr > 0 Then
                            sL = MBPF_SitzinEcke(i)
                            ' "FXF" contains the pair strings "FX" and "XF". A profile is skipped
                            ' exactly when one seat is "F" and the other is "X". "FF", blanks and
                            ' "XX" all pass.
                            If InStr("FXF", sR & sL) > 0 Then bInsert = False
                        End If

                        If bInsert = True Then
                            BS1prs(i).koord.ax = peKoord
                            BS1prs(i).koord.ex = peKoord
                            BS1prs(i).koord.ay = 0
                            ' Only x is fixed here. The span from 0 to 100000 is a placeholder
                            ' until the end coordinates are computed later in MBPF_Richtung.
                            BS1prs(i).koord.ey = 100000
                            ' When both seats are "F", bits 8 and 16 are cleared and then set to
                            ' the reference profile's saved value, so both profiles carry the same
                            ' pair of bits.
                            If piPnr > 0 And sR & sL = "FF" Then
                                With BS1prs(i)
                                    ALLG_SetzeBit(.kz, 8 + 16, 0)
                                    ALLG_SetzeBit(.kz, iMerkKZ32, 1)
                                End With
                            End If
                            ' Only the alignment mark is cleared. The end-coordinate mark stays
                            ' set, so the end points are still computed in the corner pass.
                            pbNochNichtRichtung(i) = False
                        End If

                    End If
                End If
            End If
        Next i
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Sub

    ''' <summary>
    ''' Horizontal counterpart of MBPF_gleichsenkrecht. It moves every even-kode profile at pixel y
    ''' piPixKoord to y = peKoord, gives it an x span from 0 to 100000, and applies the same "F"/"X"
    ''' seat rule and bit copy.
    ''' </summary>
    Public Sub MBPF_gleichwaagrecht(ByRef piPnr As Short, ByRef peKoord As Single, ByRef piPixKoord As Short, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean)
        '
        ' alle waagrechten Profile, die identisch zu Profil piPnr liegen, bekommen diese Werte 
        ' übergabeparameter: PNr laufende Profilnr, y-Koord, Markierung für Anfende, Markierung für Richt
        '                     PNr

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 16 '5.12.95


        Dim i As Short, iMerkKZ32 As Short

        Dim bInsert As Boolean
        Dim sL, sR As String

        sL = "" : sR = ""

        sR = " "
        If piPnr > 0 Then
            sR = MBPF_SitzinEcke(piPnr)
            iMerkKZ32 = Asc_C(BS1prs(piPnr).kz) And (8 + 16)
        End If


        For i = 1 To anzprs
            If pbNochNichtAnfende(i) = True Then

                ' Every even kode counts as horizontal here. There is no upper limit, unlike the
                ' odd-kode check for vertical profiles.
                If prstab(i).kode Mod 2 = 0 Then  'waagrecht

                    If prstab(i).ay = piPixKoord Then
                        bInsert = True
                        If piPnr > 0 Then
                            sL = MBPF_SitzinEcke(i)
                            If InStr("FXF", sR & sL) > 0 Then bInsert = False
                        End If
                        If bInsert = True Then
                            BS1prs(i).koord.ay = peKoord
                            BS1prs(i).koord.ey = peKoord
                            BS1prs(i).koord.ax = 0
                            BS1prs(i).koord.ex = 100000

                            If piPnr > 0 And sR & sL = "FF" Then
                                With BS1prs(i)
                                    ALLG_SetzeBit(.kz, 8 + 16, 0)
                                    ALLG_SetzeBit(.kz, iMerkKZ32, 1)
                                End With
                            End If
                            pbNochNichtRichtung(i) = False
                        End If
                    End If
                End If
            End If
        Next i

        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Sub

    ''' <summary>
    ''' Returns the coordinate from which a division between two references starts or ends. The
    ''' reference is either a border or frame, or a profile that is already aligned. piFehler = -1
    ''' means the referenced profile is not aligned yet, so the caller must stop and retry in the
    ''' next round. In that case the return value is 0.
    ''' </summary>
    Public Function MBPF_GrenzwertBezug(ByRef psTeilung As String, ByRef ptVtab As prsutlg, ByRef psTT As String, ByRef psLage As String, ByRef pbNochNichtRichtung() As Boolean, ByRef piAnzGrz As Short, ByRef ptBergrz() As berechnungbildgrenzen, ByRef piFehler As Short) As Single
        '
        '/* ergibt den Bezugswert von einem Grenzwert zurück              */
        '/* (Wird für die Neuberechnung der Pfosten/Riegel benötigt)     */
        '/* Uebergabeparameter :                                         */
        '/*         psTeilung      = Kz: 1=Wand/Wand, 2=RL/RL,3: Wand/Sys, 4:RL/Sys */
        '/*         pVtab          = Struktur Prseintrag der PVTab      */
        '/*         psTT           = Kennzeichen Pfosten/Riegel bisher  */
        '/*                          (nicht verpointer. bzw. unerkennb.)*/
        '/*         psLage         = Kennzeichen Anfang / Ende          */
        '/*         pbNichtRichtung= TRUE, noch nicht richtungsbezogen  */
        '/*         piAnzgrz       = Anzahl der Grenzen der Zw-Bilder   */
        '/*         ptBergrz       = Array mit den Zwbildgrenzen        */
        '/*         piFehler       = Fehlerinformation fuer Helpfkt.    */
        '/*                          <= 0 = Fehler in Helpfunktions     */
        '/*                          > 0 nichts gefunden                */


        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 18 '5.12.95

        Dim i As Short,
            iFeldNr As Short,            '/* Nummer des Feldes         */
            iFeldSeite As Short

        Dim eWert As Single

        Dim sKz As String, sLage As String, sRw As String, sPostLage As String
        Dim iPnr As Short
        Dim iEnr As Short, iEb As Short, iEbWaag As Short
        Dim iSchritt As Short
        Dim iLugr As Short, iRogr As Short

        sLage = "" : sKz = "" : sPostLage = ""

        sLage = psTT '/* S.y =tatsächliche Seite, Pfosten/Riegel       */
        ' "A" takes the entry's first reference (ken1, nr1, koord1) and any other value takes the
        ' second. The kind letter is upper-cased, so "b" and "B" are treated the same.
        If psLage = "A" Then
            With ptVtab
                sKz = UCase(.ken1.ToString)
                iPnr = .nr1
                iEnr = .koord1
            End With
        Else
            With ptVtab
                sKz = UCase(.ken2.ToString)
                iPnr = .nr2
                iEnr = .koord2

            End With
        End If

        Select Case psTeilung
            Case ksAchsteilung '/* Achsteilung Wand/Wand       */

                ' A "B" reference is a border. RahmenGrenzen looks up the nearest image border in
                ' the given axis and direction. For example, a post start ("PA") looks for a
                ' border in X with "<".
                If sKz = "B" Then '/* Bildgrenzen und rahmen bzw funek.Ri.    */
                    Select Case psTT & psLage
                        Case "PA"
                            RahmenGrenzen("X", "<", eWert, piAnzGrz, ptBergrz)
                        Case "PE"
                            RahmenGrenzen("X", ">", eWert, piAnzGrz, ptBergrz)

                        Case "RA"
                            RahmenGrenzen("Y", ">", eWert, piAnzGrz, ptBergrz)

                        Case "RE"
                            RahmenGrenzen("Y", "<", eWert, piAnzGrz, ptBergrz)
                    End Select
                Else

                    ' A profile reference must already be aligned. Otherwise its coordinate is not
                    ' final, so the function gives up for this round with piFehler = -1.
                    If pbNochNichtRichtung(iPnr) = True Then

                        piFehler = -1

                        csFehlerzeile = iMerkFehlerzeile '5.12.95
                        Exit Function

                    End If

                    ' Bit 1 of kz marks a profile listed as pnr1 in idpp, which MBPF_Richtung sets
                    ' at startup. The value is read from its partner pnr2 instead.
                    If (Asc_C(BS1prs(iPnr).kz) And 1) = 1 Then


                        For i = 1 To BSiz.idpp
                            If BSidpp(i).pnr1 = iPnr Then
                                iPnr = BSidpp(i).pnr2
                                Exit For
                            End If
                        Next i
                    End If
                    ' A post reference gives its x start and a transom reference gives its y
                    ' start.
                    If psTT = "P" Then
                        eWert = BS1prs(iPnr).koord.ax
                    Else
                        eWert = BS1prs(iPnr).koord.ay

                    End If
                End If

            Case ksRahmenlichtteilung, ksFluegellichtteilung, ksSprossenteilung, ksFluegelaussenteilung ' /* Rahmenlicht-, Fluegellicht-, Sprossen-, Fluegelaussenteilung */
                If sKz = "B" Then '/* Bildgrenzen und rahmen bzw funek.Ri.    */


                    ' A frame with bit 1 of kz is replaced by its successor frame. A frame with
                    ' bit 16 is replaced by the profile that idbp assigns to it. In that case the
                    ' reference becomes a "P" profile reference.
                    If (Asc_C(BS1zwbld(iPnr).kz) And 1) = 1 Then
                        iPnr = Nachfolgerzwbld(iPnr, 1, BS1zwbld)               '/* Rahmen System von soder sebene     */
                    ElseIf (Asc_C(BS1zwbld(iPnr).kz) And 16) = 16 Then
                        For i = 1 To BSiz.idbp
                            If BSidbp(i).bldnr = iPnr Then
                                iPnr = BSidbp(i).pnr
                                sKz = "P"  '/* aus dem Rahmen ist Pfosten geworden    */
                                Exit For
                            End If
                        Next i

                    End If
                End If
                If sKz = "B" Then
                    eWert = MBPF_GrenzwertBldr(sLage, psLage, iPnr)

                Else


                    ' A profile marked as identical is redirected to its idpp partner, exactly as
                    ' in the axis case.
                    If (Asc_C(BS1prs(iPnr).kz) And 1) = 1 Then '/* Zwischensystem            */

                        For i = 1 To BSiz.idpp
                            If BSidpp(i).pnr1 = iPnr Then
                                iPnr = BSidpp(i).pnr2
                                Exit For
                            End If
                        Next i
                    ElseIf sLage = "P" Then '/* Sys ausrich.an einer Ebene           */

                        iLugr = ebenew(CSaftmerk.webene).lugr
                        iRogr = ebenew(CSaftmerk.webene).rogr
                        For i = 1 To anzprs
                            If prstab(i).ax = prstab(iPnr).ax And prstab(i).ay > iLugr And prstab(i).ey < iRogr Then
                                iPnr = i
                                Exit For

                            End If
                        Next i
                    Else

                        ' For transoms, the first profile at the same pixel y whose x span
                        ' overlaps the current vertical plane is taken.
                        iLugr = ebenes(CSaftmerk.sebene).lugr
                        iRogr = ebenes(CSaftmerk.sebene).rogr
                        For i = 1 To anzprs
                            If prstab(i).ay = prstab(iPnr).ay And prstab(i).ax < iRogr And prstab(i).ex > iLugr Then
                                iPnr = i
                                Exit For
                            End If
                        Next i
                    End If
                    If pbNochNichtRichtung(iPnr) = True Then
                        piFehler = -1

                        csFehlerzeile = iMerkFehlerzeile '5.12.95
                        Exit Function

                    End If
                    ' The profile side nearest to the division is returned, not the axis.
                    ' MBPF_GrenzwertPf adds or subtracts the part widths depending on the side.
                    eWert = MBPF_GrenzwertPf(sLage, psLage, iPnr)

                End If

                ' Sash-light, bar and sash-outer divisions also need a glass or sash deduction
                ' from the neighbouring field. Frame-light divisions ("2") stop here.
                If psTeilung >= ksFluegellichtteilung Then

                    If sLage = "P" Then
                        iEbWaag = CSaftmerk.webene
                    Else
                        iEb = CSaftmerk.sebene
                    End If
                    If sKz = "B" Then
                        ' For a border reference, the plane is taken from the position. The start
                        ' of a post division uses vertical plane 1, and the end uses the last
                        ' vertical plane CSanzseb. Transoms use horizontal plane 1 and CSanzweb in
                        ' the same way.
                        Select Case psLage & sLage

                            Case "AP" '/* Anfpoint : Rahmeneck #1               */
                                iEb = 1
                            Case "AR" '/* Anfpoint : aktuelle Teilebene          */
                                iEbWaag = 1
                            Case "EP" '/* Endpoint : letzte  Teilebene           */
                                iEb = CSanzseb
                            Case "ER" '/* Endpoint : Rahmeneck #n                */
                                iEbWaag = CSanzweb
                        End Select
                    ElseIf sLage = "P" Then
                        ' For a profile reference, the plane is looked up from the profile's
                        ' coordinate. At a start side it is incremented, so the field after the
                        ' profile is used.
                        iEb = MBPF_ebeneausPR(iEnr, CSanzseb, ebenes)
                        If psLage = "A" Then '/* AnfPoint    */
                            iEb = iEb + 1
                        End If
                    Else
                        iEbWaag = MBPF_ebeneausPR(iEnr, CSanzweb, ebenew)
                        If psLage = "A" Then '/* AnfPoint    */
                            iEbWaag = iEbWaag + 1
                        End If
                    End If
                    ' Anfpunkt    = 1
                    ' AktuelleTeilebene = 0
                    ' EndPunkt    = Anzahl           tatsächliche nur wenn seitenbeg = true
                    ' RahmenEcke #n     1001..1099
                    If sKz = "B" Then

                        ' Border references are passed on as the kinds "X" and "Y", which
                        ' MBPF_FlgSystemAusUpdate and MBPF_eckebestimmen treat as borders.
                        If sLage = "P" Then
                            sLage = "X"
                        ElseIf sLage = "R" Then
                            sLage = "Y"
                        End If
                    End If
                    ' The field is searched on the side facing the division: right ("R") of a
                    ' start reference and left ("L") of an end reference.
                    sPostLage = "L"
                    If psLage = "A" Then '/* Anfende       */
                        sPostLage = "R"
                    End If
                    ' Feldnum/Seitennum von NachbarFeld/Grenze besorgen
                    If MBPF_FlgSystemAusUpdate(sLage, sPostLage, psLage, iPnr, iEbWaag, iEb, iFeldNr, iFeldSeite) > 0 Then
                        sRw = sLage & psLage

                        ' The deduction moves the value into the division. It is added for post
                        ' starts and transoms ends, and subtracted otherwise. For example, an end
                        ' value of 100 with a deduction of 12 for "PE" gives 88.
                        Select Case sRw

                            Case "PA", "XA", "RE", "YE"
                                iSchritt = 1
                            Case "PE", "XE", "RA", "YA"
                                '/* ende         */

                                iSchritt = -1
                        End Select
                        ' Sash-outer divisions ("6") use the sash-outer deduction. All other types
                        ' here use the glass deduction.
                        If psTeilung = "6" Then
                            eWert = eWert + iSchritt * MBPF_AbzugFlgAussenteilung(iPnr, iFeldNr, iFeldSeite)
                        Else
                            eWert = eWert + iSchritt * MBPF_AbzugGlasteilung(iPnr, iFeldNr, iFeldSeite)

                        End If

                    End If

                End If

        End Select

        ' eWert stays 0 when no division type matched.
        MBPF_GrenzwertBezug = eWert

        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Function

    ''' <summary>
    ''' Returns the inner edge of a frame from an intermediate image as a division reference. The
    ''' frame's outer line is shifted by its width, after updates from both update lists have been
    ''' applied. In axis mode the width is ignored.
    ''' </summary>
    Public Function MBPF_GrenzwertBldr(ByRef psT As String, ByRef psLage As String, ByRef piSnr As Short) As Single
        '
        '/******************************************************************/
        '/* Grenzbezug einer Teilung auf einen Rahmen in Zwbld.            */
        '/* wie MBP_GrenzwertBezug, mit anderer Schnittstelle, für Bildteilkm.     */
        '/* Uebergabeparameter : Typ T Grenzbezugsproperty P Pfosten, R Ri */
        '/*                      Lage  e Endpunkt      a Anfpunkt         */
        '/*                      piSnr Snr im Zwbld-Feld Rahmenblock 5000 */
        '/******************************************************************/
        '

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 20 '5.12.95

        Dim sRw As String
        Dim rPfeil As Single
        Dim rupd As New Datenausbldupdate()
        Dim ebCh As Short
        ''//  ebCh  : ebene in der groesseänderung gesucht werden soll
        rupd.breite = BS1zwbld(piSnr).breite
        rupd.ptr(1) = BS1zwbld(piSnr).stdptr

        ' The update search runs whenever bldr is not 4.
        If CSaftmerk.bldr <> 4 And (Not CSaftmerk.material.IsWoodAluminum Or True) Then

            ebCh = CSaftmerk.sebene
            ' Posts need the horizontal plane and transoms the vertical plane, because the width
            ' change can differ from plane to plane.
            If psT = "P" Then ebCh = CSaftmerk.webene '/* genau richtige Ebene ist von Bedeutung mo7.12.94*/
            '
            Rahmenaenderungensuchen(rupd, 9, 1, 0, "B", piSnr, " ", " ", ebCh, giAnzBldUpd, gtBldUpd, False, False)
            ' The construction's own update list is searched after the global list, with the same
            ' key.
            Rahmenaenderungensuchen(rupd, 9, 3, 0, "B", piSnr, " ", " ", ebCh, BS1z.rahmupd, BS1bldupd, False, False)

        End If
        ' In axis mode the outer line itself is the reference.
        If CSaftmerk.achsmass <> 0 Then rupd.breite = 0

        sRw = psT & psLage

        ' Example: the outer line is at x = 0 and the width is 68. A post start ("PA") is then at
        ' 68, and a post end ("PE") at outer x - 68. Transoms use the opposite signs on y: "RA"
        ' gives ay - width and "RE" gives ay + width.
        Select Case sRw
            Case "PA"
                rPfeil = BS1zwbld(piSnr).aussen.ax + rupd.breite
            Case "PE"
                rPfeil = BS1zwbld(piSnr).aussen.ax - rupd.breite

            Case "RA"
                rPfeil = BS1zwbld(piSnr).aussen.ay - rupd.breite
            Case "RE"
                rPfeil = BS1zwbld(piSnr).aussen.ay + rupd.breite
        End Select

        MBPF_GrenzwertBldr = rPfeil

        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Function

    ''' <summary>
    ''' Returns the side of an aligned profile that faces a division. The result is the profile's
    ''' axis coordinate shifted by the part of its width that lies on that side. The split is done
    ''' differently for coupled profiles, for asymmetric profiles and for centred profiles.
    ''' </summary>
    Public Function MBPF_GrenzwertPf(ByRef psT As String, ByRef psLage As String, ByRef piPnr As Short) As Single
        '
        '/*****************************************************************/
        '/* Grenzbezug einer Teilung auf einen Rahmen in einem Profil     */
        '/* wie MBP_GrenzwertBezug, mit anderer Schnittstelle und neuem   */
        '/* Verfahren zur Ermittlung der Breite mit MBBE-Funktion         */
        '/* Uebergabeparameter : Typ T Grenzbezugsproperty P Pfosten, R Ri */
        '/*                      Lage  E Endpunkt      A Anfpunkt         */
        '/*                      piPnr laufenden Profilnr                 */
        '/*****************************************************************/
        '
        '
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 22 '5.12.95

        Dim i As Short, iEb As Short
        Dim iKopptr As Short, iB As Short, iA As Short
        Dim rupd As New Datenausbldupdate()
        Dim rbbei As Single, rbber As Single, eBreitePF As Single
        Dim rbb(2) As Single
        Dim sRw As String
        Dim sKnr As String
        Dim rPfeil As Single

        sKnr = ""

        ' Bit 4 of kz marks a coupled profile. Its coupling entry gives the index of its first
        ' part (tptr) and the number of parts (anzt).
        If (Asc_C(BS1prs(piPnr).kz) And 4) = 4 Then

            With BS1kz
                For i = 1 To .kpu
                    If BS1koppueb(i).pnr = piPnr Then
                        iKopptr = i
                        iB = BS1koppueb(i).tptr
                        iA = BS1koppueb(i).anzt
                        Exit For
                    End If
                Next i
            End With
            If CSaftmerk.bldr = 4 Or CSaftmerk.material.IsWoodAluminum Then

                ' Bit 2 marks an asymmetric coupling. The first and last part widths are the two
                ' sides, and bit 8 chooses which side is derived from the total width. Example:
                ' total 100, first part 40, last part 30 with bit 8 set gives an inner side of 70
                ' and an outer side of 30.
                If (Asc_C(BS1prs(piPnr).kz) And 2) = 2 Then
                    rbbei = BS1koppteil(iB).breite
                    rbber = BS1koppteil(iB + iA - 1).breite
                    If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                        rbbei = BS1koppueb(i).breite - rbber
                    Else
                        rbber = BS1koppueb(i).breite - rbbei
                    End If
                Else
                    ' A symmetric coupling splits the total width into two equal halves.
                    rbbei = BS1koppueb(i).breite / 2
                    rbber = rbbei
                End If
            Else
                If psT = "P" Then
                    iEb = CSaftmerk.webene
                Else
                    iEb = CSaftmerk.sebene '/* in welcher EBene?     */
                End If
                ' Otherwise the total width for the current plane comes from MBPF_breitePF, using
                ' the plane number plus 1000. Each end part's width is then updated separately
                ' below.
                eBreitePF = MBPF_breitePF(piPnr, iEb + 1000, 0, 0, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)
                '/* Anfpos */
                rupd.breite = BS1koppteil(iB).breite
                rupd.ptr(1) = BS1koppteil(iB).stdptr

                ' The start part is searched with the key 1000 + profile number, and the end part
                ' with 2000 + profile number, so the two parts can receive different updates.
                Rahmenaenderungensuchen(rupd, 9, 1, 0, "B", 1000 + piPnr, " ", " ", iEb, giAnzBldUpd, gtBldUpd, False, False)
                Rahmenaenderungensuchen(rupd, 9, 3, 0, "B", 1000 + piPnr, " ", " ", iEb, BS1z.rahmupd, BS1bldupd, False, False)
                rbb(1) = rupd.breite
                '/* Endpos */
                rupd.breite = BS1koppteil(iB + iA - 1).breite
                rupd.ptr(1) = BS1koppteil(iB + iA - 1).stdptr
                Rahmenaenderungensuchen(rupd, 9, 1, 0, "B", 2000 + piPnr, " ", " ", iEb, giAnzBldUpd, gtBldUpd, False, False)
                Rahmenaenderungensuchen(rupd, 9, 3, 0, "B", 2000 + piPnr, " ", " ", iEb, BS1z.rahmupd, BS1bldupd, False, False)
                rbb(2) = rupd.breite
                If (Asc_C(BS1prs(piPnr).kz) And 2) = 2 Then
                    rbbei = rbb(1)
                    rbber = rbb(2)
                    If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                        rbbei = eBreitePF - rbber
                    Else
                        rbber = eBreitePF - rbbei
                    End If
                Else
                    ' In the symmetric case each side is its end-part width plus the coupling's
                    ' left or right extra value (dmml, dmmr).
                    rbbei = rbb(1) + BS1koppueb(iKopptr).dmml
                    rbber = rbb(2) + BS1koppueb(iKopptr).dmmr
                End If

            End If
        Else
            ' A plain profile uses its own width, with global updates under the "P" key. Here iEb
            ' is still 0.
            rupd.breite = BS1prs(piPnr).breite
            Rahmenaenderungensuchen(rupd, 9, 1, 0, "P", piPnr, " ", " ", iEb, giAnzBldUpd, gtBldUpd, False, False)
            rbb(1) = rupd.breite
            If (Asc_C(BS1prs(piPnr).kz) And 2) = 2 Then
                ' An asymmetric profile lies entirely on one side of its axis. The digit derived
                ' from bit 16 selects whether the division side gets the full width or nothing.
                sKnr = GetString((Asc_C(BS1prs(piPnr).kz) And 16) = 16)
                Select Case psT & psLage & sKnr
                    Case "PA0", "PE1", "RA0", "RE1"

                        rbbei = rbb(1)
                    Case "PA1", "PE0", "RA1", "RE0"

                        rbbei = 0
                End Select


            Else
                ' A centred profile splits its width into two equal halves. For example, 60 gives
                ' 30 on each side.
                rbbei = rbb(1) / 2

            End If
            rbber = rbbei
        End If
        ' In axis mode the axis itself is the reference, on both sides.
        If CSaftmerk.achsmass <> 0 Then
            rbber = 0
            rbbei = 0
        End If
        sRw = psT & psLage


        ' Example: axis x = 500 with an outer side of 30 gives a post start of 530, and a post end
        ' of 500 minus the inner side. Transoms use y with the opposite signs.
        Select Case sRw
            Case "PA"
                rPfeil = BS1prs(piPnr).koord.ax + rbber

            Case "PE"
                rPfeil = BS1prs(piPnr).koord.ax - rbbei


            Case "RA"
                rPfeil = BS1prs(piPnr).koord.ay - rbber
            Case "RE"
                rPfeil = BS1prs(piPnr).koord.ay + rbbei
        End Select
        MBPF_GrenzwertPf = rPfeil

        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Function

    ''' <summary>
    ''' Shifts Z-shaped profiles so that their position matches the profiles they are joined to. The
    ''' shift is half a width difference. It is applied in x for kode 1 and in y for kode 2, and
    ''' only to profiles whose corner connections mark them as Z joins.
    ''' </summary>
    Public Sub MBPF_LageAnpassungZprofil()
        '
        '
        '     '/*****************************************************************/
        '     '/* Zprofil-Lage anpassen, weil Waagrecht/Senkrecht             */
        '     '/* Anpassung geht nur in Ganzzahlen und bei Funktionssystemrichtung           */
        '     '/*****************************************************************/
        '

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 24 '5.12.95

        Dim i, j, iPnr2, iSchritt As Short

        Dim bZpr As Boolean

        Dim bhtab(2) As Single

        Dim eb As Single

        Dim sAnlfneu, sAnlf1 As String
        sAnlfneu = "" : sAnlf1 = ""


        For i = 1 To BS1z.prs
            ' Only kode 1 and 2 are handled, with bit 2 of jz clear and bits 8 and 16 of kz clear.
            If prstab(i).kode <= 2 Then
                If (Asc_C(BS1prs(i).jz) And 2) = 0 Then
                    If (Asc_C(BS1prs(i).kz) And 8 + 16) = 0 Then
                        ' A fresh update record for each profile, so values from earlier profiles
                        ' do not carry over.
                        Dim rupd As New Datenausbldupdate()
                        If STDK_Zprofil(BS1prs(i).stdptr, "") = True Then
                            bZpr = False

                            ' The lookup fills ptr(3) and ptr(4) with the corner connections at
                            ' both ends. A connection whose text starts with "WS" marks the
                            ' profile as a Z join.
                            Rahmenaenderungensuchen(rupd, 1, 24, -1, "P", i, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)
                            If rupd.ptr(3) > 0 Then

                                If Left(STDK_Eckverb_Get(rupd.ptr(3), 1), 2) = "WS" Then
                                    bZpr = True
                                End If
                            End If
                            If rupd.ptr(4) > 0 Then
                                If Left(STDK_Eckverb_Get(rupd.ptr(4), 1), 2) = "WS" Then
                                    bZpr = True


                                End If
                            End If
                            If bZpr = True Then

                                '/* Richtung ist System        */

                                If MBPF_LageAnpassungZprofil_NurZprofile(i) = True Then


                                    ' When only Z profiles share this line, the width difference
                                    ' comes from the two parts of the wg entry that divides this
                                    ' profile (iTeilt = 1000 + profile).
                                    For j = 1 To BSstpz(1).iAnzWg
                                        If BSwg(j).iTeilt = 1000 + i Then

                                            ' Originals above 1000 take their part widths from the
                                            ' post parts and others from the image parts.
                                            If BSwg(j).iUrGeteilt > 1000 Then
                                                bhtab(1) = BSpfaustlg(BSwg(j).iWteile(1)).breite
                                                bhtab(2) = BSpfaustlg(BSwg(j).iWteile(2)).breite
                                            Else

                                                bhtab(1) = BSblaustlg(BSwg(j).iWteile(1)).breite
                                                bhtab(2) = BSblaustlg(BSwg(j).iWteile(2)).breite
                                            End If
                                            ' Example: part widths 80 and 60 give direction +1 and
                                            ' shift 10. A post then moves 10 to lower x and a
                                            ' transom 10 to higher y. Equal widths give no shift
                                            ' and end the search.
                                            iSchritt = Math.Sign(bhtab(1) - bhtab(2))
                                            eb = Math.Abs(bhtab(1) - bhtab(2)) / 2
                                            If eb <= 0 Then
                                                Exit For
                                            End If
                                            If prstab(i).kode = 1 Then

                                                BS1prs(i).koord.ax = BS1prs(i).koord.ax - iSchritt * eb

                                                BS1prs(i).koord.ex = BS1prs(i).koord.ex - iSchritt * eb
                                            Else

                                                BS1prs(i).koord.ay = BS1prs(i).koord.ay + iSchritt * eb
                                                BS1prs(i).koord.ey = BS1prs(i).koord.ey + iSchritt * eb


                                            End If
                                            Exit For


                                        End If
                                    Next j

                                Else


                                    ' Otherwise the first non-Z profile on the same line is used
                                    ' as the partner, and its text from
                                    ' STPD_WechselteilVerschiebung_Stil is compared with this
                                    ' profile's text.
                                    sAnlfneu = STPD_WechselteilVerschiebung_Stil(i, BS1AnlfIdxPf, BS1AnlfPf)
                                    For j = 1 To BS1z.prs
                                        If j <> i And prstab(j).kode = prstab(i).kode Then


                                            If MBPF_LageAnpassungZprofil_GleicheLage(j, i) = True Then '/* gleiche Lage               */
                                                If STDK_Zprofil(BS1prs(j).stdptr, "") = False Then
                                                    sAnlf1 = STPD_WechselteilVerschiebung_Stil(j, BS1AnlfIdxPf, BS1AnlfPf)
                                                    iPnr2 = j
                                                    Exit For

                                                End If
                                            End If

                                        End If
                                    Next j

                                    '/* Breite des allgemeinen Profils ermitteln bzw. begrenzen             */
                                    If (Asc_C(BS1prs(iPnr2).kz) And 4) > 0 Then '/* KoppProf        */
                                        With BS1kz
                                            For j = 1 To .kpu
                                                If BS1koppueb(j).pnr = iPnr2 Then
                                                    rupd.breite = BS1koppueb(j).breite
                                                    Exit For
                                                End If
                                            Next j

                                        End With
                                    Else
                                        rupd.breite = BS1prs(iPnr2).breite

                                    End If


                                    '/* Anpassung des ggstehenden Zprofils   */
                                    If sAnlfneu = sAnlf1 Then
                                        eb = (rupd.breite - BS1prs(i).breite) / 2

                                    Else
                                        eb = -(rupd.breite - BS1prs(i).breite) / 2

                                    End If
                                    If prstab(i).kode = 1 Then

                                        BS1prs(i).koord.ax = BS1prs(i).koord.ax - eb

                                        BS1prs(i).koord.ex = BS1prs(i).koord.ex - eb
                                    Else

                                        BS1prs(i).koord.ay = BS1prs(i).koord.ay + eb
                                        BS1prs(i).koord.ey = BS1prs(i).koord.ey + eb


                                    End If


                                End If


                            End If


                        End If
                    End If
                End If
            End If
        Next i

        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Sub

    ''' <summary>
    ''' Reports whether two profiles lie on the same pixel line. It compares ax when the second
    ''' profile has kode 1, and ay otherwise.
    ''' </summary>
    Public Function MBPF_LageAnpassungZprofil_GleicheLage(ByRef piIdxJ As Short, ByRef piIdxK As Short) As Boolean

        '/*****************************************************************/
        '/* gibt die Lage in Bezug auf eval/rval zurück            */
        '/* Eingabe = die zu vergleichenden Profile                     */
        '/* Werte werden ausschliesslich in srv/srws verglichen           */
        '/*   08.11.2005 BUG-1180                                       */
        '/*****************************************************************/
        '

        Dim iMerkFehlerzeile As Integer
        iMerkFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 26

        Dim iSrvJ As Short, iSrvK As Short

        MBPF_LageAnpassungZprofil_GleicheLage = False
        If prstab(piIdxK).kode = 1 Then
            iSrvJ = prstab(piIdxJ).ax
            iSrvK = prstab(piIdxK).ax
        Else
            iSrvJ = prstab(piIdxJ).ay
            iSrvK = prstab(piIdxK).ay
        End If
        If iSrvJ = iSrvK Then
            MBPF_LageAnpassungZprofil_GleicheLage = True
        End If

        csFehlerzeile = iMerkFehlerzeile
    End Function

    ''' <summary>
    ''' Returns True unless another profile with the same kode on the same line is not a Z profile.
    ''' It is therefore also True when there is no other profile on that line.
    ''' </summary>
    Public Function MBPF_LageAnpassungZprofil_NurZprofile(ByRef piPnr As Short) As Boolean

        '/*****************************************************************/
        '/* Gibt True zurück, wenn nur Zprofile gleicher Lage            */
        '/*****************************************************************/

        Dim iMerkFehlerzeile As Integer
        iMerkFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 28

        Dim i As Short

        MBPF_LageAnpassungZprofil_NurZprofile = True
        For i = 1 To BS1z.prs
            If i <> piPnr Then
                If prstab(i).kode = prstab(piPnr).kode Then
                    If MBPF_LageAnpassungZprofil_GleicheLage(i, piPnr) = True Then
                        ''/* gleiche Lage               */

                        If STDK_Zprofil(BS1prs(i).stdptr, "") = False Then
                            '/* gibt es nicht Zprofil     */

                            MBPF_LageAnpassungZprofil_NurZprofile = False
                            Exit For

                        End If

                    End If



                End If
            End If
        Next i

        csFehlerzeile = iMerkFehlerzeile
    End Function


    ''' <summary>
    ''' Adds passive posts or transoms to the linked list of division parts, block by block. Each
    ''' passive part gets a fraction of the block, with a denominator of (PR count + 1) times the
    ''' part count on entry. When a block holds bars, the part is placed between the bars whose
    ''' share matches its position. The numerator of the neighbouring part is reduced by the same
    ''' amount.
    ''' </summary>
    Public Sub MBPF_PassivePRaufnehmen(ByRef psPR As String, ByRef piBlockNr As Short, ByRef piZaePR As Short(), ByRef piZaeSpr As Short(), ByRef piAnzPassPR As Short, ByRef ptPassPR As TPassivePR(), ByRef piAnzTT As Short, ByRef ptTeile As TTeilungsTeil(), ByRef ptVtab As prsutlg())
        '/*************************************************************/
        '/* Passive Pfosten / Riegel für einen Block aufnehmen        */
        '/* übergabeparameter : sPR       = gerade verarbeitetes PR   */
        '/*                     iBlockNr  = gerade zu verarbeitender  */
        '/*                                 Block                     */
        '/*                     iZaePR()  = Anzahl PR für die Blöcke  */
        '/*                     iZaeSpr() = Anzahl Sprossen für die Bl*/
        '/*                     iAnzPassPR= Anzahl passiver PR        */
        '/*                     ptPassivPr= passive PR                */
        '/*                     iAnzTT    = Anzahl Teilungsteile      */
        '/*                     ptTeile   = Teilungsteile             */
        '/*                     ptVtab    = Vtab-PR                   */
        '/*************************************************************/

        Dim iMerkFehlerzeile As Integer
        iMerkFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 30

        Dim i As Short, j As Short, iPos As Short, iTyp As Short, iPtr As Short, iLaenge As Short,
            iMerkLaenge As Short, iAnzPR As Short, iAnzSpr As Short, iAnzTTMerk As Short, iPosMerk As Short, iStartTeil As Short

        Dim sTeil, sTeile2 As String

        sTeil = "" : sTeile2 = ""

        '//  Zur Anpassung der Abzüge berechne ich die Gesamtanzahl der Teilungsteile  

        '/* Rein kommen nur die passiven, die nicht in der Vtab aufgeführt sind, daher die Anpassung am Ende  

        iAnzTTMerk = piAnzTT

        ' The head of the list gives the first part of block 1.
        iStartTeil = MBPF_StartTeil(piAnzTT, ptTeile)
        For i = 1 To piBlockNr
            iPosMerk = 0
            iPos = iStartTeil
            Do
                ' As written, the condition is (block matches And kind matches) Or kind is "B".
                ' The first part of kind "B" therefore stops the search in any block.
                If ptTeile(iPos).iBlockNr = i And ptTeile(iPos).sKz = psPR Or ptTeile(iPos).sKz = "B" Then
                    iPosMerk = iPos
                    Exit Do
                End If
                iPos = ptTeile(iPos).iPtrW
            Loop While iPos <> 0

            ' Blocks without posts or transoms are skipped and do not advance the start part.
            If piZaePR(i) > 0 Then

                iAnzPR = piZaePR(i) + 1

                ' Example: 2 PR in the block (iAnzPR = 3) with 4 parts on entry gives the suffix
                ' "/12".
                sTeil = "/" & CStr(iAnzPR * iAnzTTMerk)

                Dim iaSprRef As Short()
                If piZaeSpr(i) > 0 Then

                    ' The bar parts of the block are collected in list order. The first "S" part
                    ' is found, and the following parts are taken along iPtrW.
                    ReDim iaSprRef(piZaeSpr(i))

                    iPos = iStartTeil
                    Do
                        If ptTeile(iPos).iBlockNr = i And ptTeile(iPos).sKz = "S" Then
                            iaSprRef(1) = iPos
                            Exit Do
                        End If
                        iPos = ptTeile(iPos).iPtrW
                    Loop While iPos <> 0

                    For j = 2 To piZaeSpr(i)
                        iaSprRef(j) = ptTeile(iPos).iPtrW
                        iPos = ptTeile(iPos).iPtrW
                    Next j

                    iAnzSpr = piZaeSpr(i) + 1

                    iTyp = 0
                    ' Every passive PR of the block becomes a new part. iTyp counts them within
                    ' the block.
                    For iPos = 1 To piAnzPassPR
                        If ptPassPR(iPos).iBlockNr = i Then
                            iTyp = iTyp + 1

                            piAnzTT = piAnzTT + 1
                            ReDim Preserve ptTeile(piAnzTT)

                            Initialize(ptTeile)
                            ptTeile(piAnzTT).sKz = GetChar(psPR)
                            ptTeile(piAnzTT).iBlockNr = i
                            ptTeile(piAnzTT).tVtab = ptVtab(ptPassPR(iPos).iIdxVtab).Clone

                            ' The passive part goes into the first gap j whose end share iAnzPR*j
                            ' reaches the part's position iAnzSpr*iTyp. Example: iAnzPR = 3 and
                            ' iAnzSpr = 2 with iTyp 1 give position 2, which is inside gap 1
                            ' (length 3).
                            For j = 1 To piZaeSpr(i) + 1
                                ''endpos *******
                                iPtr = iAnzSpr * iTyp
                                iLaenge = iAnzPR * j
                                If iPtr <= iLaenge Then

                                    If iPtr < iLaenge Then


                                        ' The offset into the gap becomes the numerator, capped at
                                        ' iAnzSpr. In the example this gives "2" + suffix. The bar
                                        ' that closes the gap gets the rest, 3 - 2 = 1.
                                        iMerkLaenge = iPtr - iAnzPR * (j - 1)
                                        If iMerkLaenge > iAnzSpr Then
                                            sTeile2 = CStr(iAnzSpr)
                                        Else
                                            sTeile2 = CStr(iMerkLaenge)

                                        End If
                                        ptTeile(piAnzTT).tVtab.eingabe = sTeile2 + sTeil

                                        ' In the last gap no bar follows, so the rest goes to the
                                        ' block's first matching part and the new part is linked
                                        ' before it.
                                        If j = piZaeSpr(i) + 1 Then

                                            ptTeile(iPosMerk).tVtab.eingabe = (iAnzPR - iMerkLaenge) & sTeil
                                            MBPF_TeilVerpointerung("V", piAnzTT, iPosMerk, ptTeile)

                                            Exit For
                                        End If


                                        ptTeile(iaSprRef(j)).tVtab.eingabe = (iAnzPR - iMerkLaenge) & sTeil
                                        MBPF_TeilVerpointerung("V", piAnzTT, iaSprRef(j), ptTeile)
                                        Exit For

                                    Else


                                        ' Spezialaussage TEILUNG auf der Sprossenposition  

                                        ptTeile(piAnzTT).tVtab.eingabe = "0/1"
                                        ptTeile(piAnzTT).eAbzug(1) = ptTeile(iaSprRef(j)).eAbzug(1)
                                        ptTeile(iaSprRef(j)).eAbzug(1) = 0
                                        MBPF_TeilVerpointerung("N", piAnzTT, iaSprRef(j), ptTeile)
                                        Exit For

                                    End If

                                End If
                            Next j
                        End If
                    Next iPos


                Else

                    ' Kein Sprosse, aber passiver PR  


                    For iPos = 1 To piAnzPassPR
                        ' Without bars, each passive PR and the block's own part get equal shares
                        ' of "1" + suffix, and the passive parts are linked before that part.
                        If ptPassPR(iPos).iBlockNr = i Then
                            piAnzTT = piAnzTT + 1
                            ReDim Preserve ptTeile(piAnzTT)
                            Initialize(ptTeile)
                            ptTeile(piAnzTT).sKz = GetChar(psPR)
                            ptTeile(piAnzTT).iBlockNr = i
                            ptTeile(piAnzTT).tVtab = ptVtab(ptPassPR(iPos).iIdxVtab)

                            ptTeile(piAnzTT).tVtab.eingabe = "1" + sTeil

                            MBPF_TeilVerpointerung("V", piAnzTT, iPosMerk, ptTeile)
                        End If
                    Next iPos

                    ptTeile(iPosMerk).tVtab.eingabe = "1" + sTeil
                End If
                ' The next block starts after the part found in this block. A 0 ends the list and
                ' the loop.
                iStartTeil = ptTeile(iPosMerk).iPtrW

                If iStartTeil = 0 Then
                    Exit For
                End If

            End If

        Next i

        csFehlerzeile = iMerkFehlerzeile

    End Sub


    ''' <summary>
    ''' Main entry of the system alignment. It prepares borders and marks, and runs posts and
    ''' transoms through the division tables until no profile waits for a reference. Any remaining
    ''' profiles are aligned from their corners, and end coordinates are computed when slanted
    ''' profiles exist. The loop stops with error 211 as soon as a round resolves nothing new.
    ''' </summary>
    Public Sub MBPF_Richtung(ByRef piDummy As Short)
        '/*****************************************************************/
        '/* Richtung des Systems beginnen / Hauptaufruf            */
        '/* Uebergabeparameter   : Pufferbereich                       */
        '/*****************************************************************/
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 32 '5.12.95


        Dim i As Short, iZaehl As Short, iZaehl2 As Short,
            iFehler As Short, iErgEcke As Short,
            iAnzGrz As Short, iAnzVtab As Short,
            iCh As Short,
            iAnzPacL As Short, iAnzPacL1 As Short
        Dim bOk, bAchsmass As Boolean

        Dim bNochNichtAnfende() As Boolean
        Dim bNochNichtRichtung() As Boolean

        Dim bHatPF, bHatRie As Boolean

        Dim rEckeAbz, rEckeAnfX, rEckeAnfY As Single,
            rEckeEndX, rEckeEndY As Single
        Dim iCh2 As Short, iEckeA As Short, iEckeE As Short,
            iAptr As Short, iEptr As Short
        Dim sPacL, sPacRechts As String

        Dim Echte As New echtkoord


        ' Both mark arrays are indexed by profile number. bNochNichtRichtung means the position is
        ' still open, and bNochNichtAnfende means the end coordinates are still open.
        ReDim bNochNichtRichtung(BS1z.prs)
        ReDim bNochNichtAnfende(BS1z.prs)

        Dim BldBerc(1) As berechnungbildgrenzen
        Initialize(BldBerc)
        Dim ptVtab(1) As prsutlg
        Initialize(ptVtab)

        ' Laden von Eckübergang
        If giAnzBldUpd > 0 Then
            With CSaftmerk
                ALLG_SetzeBit(.aktion3, 1, 0)
                ALLG_SetzeBit(.aktion1, 128, 1)
            End With
        End If

        '**   Initialisieren von Grenzen in Zwbilder
        For i = 1 To BS1z.zwbld
            ' Every intermediate image without bit 4 of kz adds one border entry, with type,
            ' course, light coordinates and pointer, for MBPF_GrenzwertBezug.
            If (Asc_C(BS1zwbld(i).kz) And 4) = 0 Then

                iAnzGrz = iAnzGrz + 1
                ReDim Preserve BldBerc(iAnzGrz)
                Initialize(BldBerc)

                BldBerc(iAnzGrz).typ = BS1zwbld(i).typ
                BldBerc(iAnzGrz).kurs = BS1zwbld(i).kurs
                BldBerc(iAnzGrz).koord = BS1zwbld(i).luft.Clone
                BldBerc(iAnzGrz).ptr = BS1zwbld(i).lptr
                BldBerc(iAnzGrz).abzug = 0

            End If
        Next i
        '
        '**   Initialisieren von idpp, idbp Zuordnungen
        For i = 1 To BSiz.idpp
            ' Profiles listed as pnr1 in idpp get bit 1 of kz. They are then never aligned
            ' themselves and are read through their partner. idbp profiles get bit 2.
            With BS1prs(BSidpp(i).pnr1)
                ALLG_SetzeBit(.kz, 1, 1)
                '
            End With
        Next i
        For i = 1 To BSiz.idbp
            With BS1prs(BSidbp(i).pnr)
                ALLG_SetzeBit(.kz, 2, 1)
                '
            End With
        Next i
        For i = 1 To BS1z.prs
            ' Every profile without bit 1 starts with both its position and its end coordinates
            ' open.
            If (Asc_C(BS1prs(i).kz) And 1) <> 1 Then
                bNochNichtRichtung(i) = True
                bNochNichtAnfende(i) = True
            End If

        Next i
        '/*---- Alle Profile mit noch pfeilbehaftetem Ende ----*/
        If CSanzpfo > 0 Then bHatPF = True
        If CSanzrie > 0 Then bHatRie = True


        iAnzPacL = BS1z.prs
        iAnzPacL1 = BS1z.prs

        Do
            If bHatPF = True Then
                ' When a light division also holds axis locks, the table is split into two passes.
                ' The first places the axis-bound profiles as an axis division, and the second
                ' divides the remaining light spaces between them.
                bAchsmass = MBPF_AchsmassBeiLicht(CSaftmerk.tw, CSanzpu, vputab)

                If CSaftmerk.tw = 5 Or bAchsmass = True Then
                    iAnzVtab = 0
                    ReDim ptVtab(1)
                    Initialize(ptVtab)

                    ' A positive error from converting the table (e.g. 660 for a fraction that is
                    ' too long) is recorded and ends the alignment.
                    MBPF_SetzeAchsmassWerte(bAchsmass, iAnzVtab, ptVtab, CSanzpu, vputab, iFehler)
                    If iFehler > 0 Then

                        ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehler, False)
                        csFehlerzeile = iMerkFehlerzeile

                        Exit Sub
                    End If

                    ' The light pass runs only when the axis pass returned no error. A negative
                    ' error leaves the light pass to a later round.
                    MBPF_teilung("P", iAnzVtab, ptVtab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, False)
                    If iFehler = 0 Then


                        iAnzVtab = 0
                        '/* a.Gitterloesung   */

                        ReDim ptVtab(1)
                        Initialize(ptVtab)
                        MBPF_SetzeLichtmassWerte(bAchsmass, iAnzVtab, ptVtab, CSanzpu, vputab)
                        MBPF_teilung("P", iAnzVtab, ptVtab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, bAchsmass)

                    End If

                Else
                    MBPF_teilung("P", CSanzpu, vputab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, False)

                End If

                ' Positive errors are recorded with code 400 and stop the whole routine. Negative
                ' errors only mean "retry in the next round".
                If iFehler > 0 Then

                    ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehler, False)
                    csFehlerzeile = iMerkFehlerzeile

                    Exit Sub

                End If

            End If
            If bHatRie = True Then
                bAchsmass = MBPF_AchsmassBeiLicht(CSaftmerk.ts, CSanzru, vrutab)
                If CSaftmerk.ts = 5 Or bAchsmass = True Then
                    iAnzVtab = 0

                    ReDim ptVtab(1)
                    Initialize(ptVtab)

                    MBPF_SetzeAchsmassWerte(bAchsmass, iAnzVtab, ptVtab, CSanzru, vrutab, iFehler)
                    If iFehler > 0 Then

                        ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehler, False)
                        csFehlerzeile = iMerkFehlerzeile

                        Exit Sub
                    End If

                    MBPF_teilung("R", iAnzVtab, ptVtab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, False)

                    If iFehler = 0 Then

                        iAnzVtab = 0
                        '/* a.Gitterloesung   */

                        ReDim ptVtab(1)
                        Initialize(ptVtab)
                        MBPF_SetzeLichtmassWerte(bAchsmass, iAnzVtab, ptVtab, CSanzru, vrutab)
                        MBPF_teilung("R", iAnzVtab, ptVtab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, bAchsmass)


                    End If
                Else
                    MBPF_teilung("R", CSanzru, vrutab, bNochNichtRichtung, bNochNichtAnfende, iAnzGrz, BldBerc, iFehler, False)

                End If
                If iFehler > 0 Then

                    ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehler, False)
                    csFehlerzeile = iMerkFehlerzeile

                    Exit Sub

                End If


            End If



            ' Profiles still open after the division tables are placed from their corners. Slanted
            ' profiles (kode 7) are placed by MBPF_schraege.
            For iZaehl = 1 To BS1z.prs
                If bNochNichtRichtung(iZaehl) = True And (Asc_C(BS1prs(iZaehl).kz) And 1) <> 1 Then
                    If prstab(iZaehl).kode <> 7 Then

                        ' When bits 2 and 4 of ident equal exactly 2, the profile counts as
                        ' aligned without any coordinate being set.
                        If (Asc_C(prstab(iZaehl).ident) And (2 + 4)) = 2 Then
                            bNochNichtRichtung(iZaehl) = False
                        Else
                            ' The start corner is tried first. A result of 0 means aligned, with
                            ' the position in rEckeAbz. A positive result is an error, and a
                            ' negative result leaves the profile open for the end corner.
                            iErgEcke = MBPF_AusEcke(1, iZaehl, prstab(iZaehl).nr1, bNochNichtRichtung, rEckeAbz)
                            Select Case iErgEcke
                                Case 0

                                    bNochNichtRichtung(iZaehl) = False

                                Case Is > 0

                                    ALLG_FEHL_aufnehmen(2, 400, 0, "", iErgEcke, False)
                                    csFehlerzeile = iMerkFehlerzeile

                                    Exit Sub
                            End Select
                            If bNochNichtRichtung(iZaehl) = True Then
                                iErgEcke = MBPF_AusEcke(2, iZaehl, prstab(iZaehl).nr2, bNochNichtRichtung, rEckeAbz)


                                Select Case iErgEcke
                                    Case 0

                                        bNochNichtRichtung(iZaehl) = False

                                    Case Is > 0

                                        ALLG_FEHL_aufnehmen(2, 400, 0, "", iErgEcke, False)
                                        csFehlerzeile = iMerkFehlerzeile

                                        Exit Sub
                                End Select
                            End If
                        End If
                        If bNochNichtRichtung(iZaehl) = False Then


                            ' The new position is handed on to every profile on the same line.
                            ' Even kodes go through the horizontal routine and odd kodes through
                            ' the vertical routine.
                            If prstab(iZaehl).kode Mod 2 = 0 Then

                                MBPF_gleichwaagrecht(iZaehl, rEckeAbz, prstab(iZaehl).ay, bNochNichtRichtung, bNochNichtAnfende)
                            Else

                                MBPF_gleichsenkrecht(iZaehl, rEckeAbz, prstab(iZaehl).ax, bNochNichtRichtung, bNochNichtAnfende)

                            End If
                        End If
                    Else

                        ' On success the computed coordinates are copied into the profile as a
                        ' whole.
                        MBPF_schraege(iZaehl, Echte, bNochNichtRichtung, bNochNichtAnfende, iFehler)

                        Select Case iFehler
                            Case 0

                                bNochNichtRichtung(iZaehl) = False
                                '/* Pointer auf Systemprofil   */
                                BS1prs(iZaehl).koord = Echte.Clone
                                ' ConvIntTechn kann zwar Endkoord errechnen, diese werden jedoch zur Abrade nicht abgespeichert
                                ' sie werden aber zur Rundung gebraucht, um einwandfreie Lageinformation zu erhalten.


                            Case Is > 0

                                ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehler, False)
                                csFehlerzeile = iMerkFehlerzeile

                                Exit Sub

                        End Select
                    End If
                End If

                ' End coordinates are computed only when slanted profiles exist (CSanzschr > 0),
                ' and only for aligned profiles whose ends are still open.
                If CSanzschr > 0 Then
                    If bNochNichtRichtung(iZaehl) = False And bNochNichtAnfende(iZaehl) = True And (Asc_C(BS1prs(iZaehl).kz) And 1) <> 1 Then ' alle noch nicht ENDE-behafteten Profile durchgehen 
                        If (Asc_C(BS1prs(iZaehl).kz) And 1) <> 1 Then

                            iCh = iZaehl
                            iEckeA = prstab(iZaehl).nr1
                            sPacL = "P"
                            iCh2 = iZaehl
                            iEckeE = prstab(iZaehl).nr2
                            sPacRechts = "P"
                            ' By default both ends use the profile's own corners with type "P". An
                            ' idpe entry for the profile replaces profile, corner and type
                            ' separately for the start and for the end.
                            For i = 1 To BSiz.idpe

                                If BSidpe(i).pnr = iZaehl Then '/*Pruefung das anfept. auch Spiegel bei Schraegen  */

                                    iCh = BSidpe(i).snr1
                                    iEckeA = BSidpe(i).enr1
                                    sPacL = BSidpe(i).typ1
                                    iCh2 = BSidpe(i).snr2
                                    iEckeE = BSidpe(i).enr2
                                    sPacRechts = BSidpe(i).typ2

                                    Exit For
                                End If
                            Next i
                            MBPF_endkoordinaten(bNochNichtRichtung, iZaehl, eckentab(iEckeA), sPacL, iCh, "A", rEckeAnfX, rEckeAnfY, iAptr, BS1z, BS1zwbld, BS1prs, BS1kz, BS1koppueb, BS1koppteil)

                            ' When the start call leaves "FF" in the shared xsAllgVerw, the end
                            ' call and the storing are skipped. The marker is reset to spaces and
                            ' the ends stay open for the next round.
                            If xsAllgVerw.Value <> "FF" Then

                                MBPF_endkoordinaten(bNochNichtRichtung, iZaehl, eckentab(iEckeE), sPacRechts, iCh2, "E", rEckeEndX, rEckeEndY, iEptr, BS1z, BS1zwbld, BS1prs, BS1kz, BS1koppueb, BS1koppteil)
                            End If
                            If xsAllgVerw.Value <> "FF" Then

                                ' Coordinates are rounded to 3 decimals, so later equality and
                                ' slope tests work on stable values.
                                BS1prs(iZaehl).koord.ax = ALLG_Runden(rEckeAnfX, 3)
                                BS1prs(iZaehl).koord.ay = ALLG_Runden(rEckeAnfY, 3)
                                BS1prs(iZaehl).aptr = iAptr

                                '/* Enddaten     */

                                BS1prs(iZaehl).koord.ex = ALLG_Runden(rEckeEndX, 3)
                                BS1prs(iZaehl).koord.ey = ALLG_Runden(rEckeEndY, 3)
                                BS1prs(iZaehl).eptr = iEptr
                                bNochNichtAnfende(iZaehl) = False
                            Else

                                xsAllgVerw = FixedString.Space


                            End If
                        End If
                        ' Any error already recorded in xiFehlanz ends the routine at once.
                        If xiFehlanz > 0 Then

                            csFehlerzeile = iMerkFehlerzeile

                            Exit Sub
                        End If


                    End If
                End If


            Next iZaehl


            ' Counts profiles whose position is still open and, when slanted profiles exist,
            ' profiles whose ends are still open.
            iZaehl = 0
            iZaehl2 = 0

            For i = 1 To BS1z.prs
                If bNochNichtRichtung(i) = True Then iZaehl = iZaehl + 1
                If CSanzschr > 0 Then
                    If bNochNichtAnfende(i) = True Then iZaehl2 = iZaehl2 + 1

                End If
            Next i


            ' When all positions are set, the division tables are not run again. The loop then
            ' continues only while ends are still open.
            If iZaehl = 0 Then
                bHatPF = False
                bHatRie = False
                If CSanzschr > 0 Then
                    If iZaehl2 > 0 Then

                        ' Each extra round must reduce the number of open ends. If the count stays
                        ' the same (e.g. 3 in two rounds), error 211 is recorded to prevent an
                        ' endless loop.
                        If iZaehl2 < iAnzPacL1 Then

                            iAnzPacL1 = iZaehl2
                        Else
                            ALLG_FEHL_aufnehmen(2, 400, 0, "", 211, False)
                            csFehlerzeile = iMerkFehlerzeile

                            Exit Sub
                        End If
                    Else
                        Exit Do
                    End If

                Else

                    Exit Do
                End If
            Else

                ' The same progress rule applies to open positions. The first round must resolve
                ' at least one profile, because the limit starts at the total profile count.
                If iZaehl < iAnzPacL Then

                    iAnzPacL = iZaehl

                Else

                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 211, False)
                    csFehlerzeile = iMerkFehlerzeile

                    Exit Sub
                End If
            End If
        Loop


        For i = 1 To BS1z.prs

            bOk = True
            If (Asc_C(BS1prs(i).kz) And 1) = 0 Then
                If BS1prs(i).koord.ax <> BS1prs(i).koord.ex Then
                    ' Profiles whose rounded slope |dy/dx| is below 1 get bit 64 of kz, and this
                    ' includes horizontal ones. Profiles with ax = ex (vertical) and steeper ones
                    ' have bit 1 of jz cleared.
                    If Math.Abs(ALLG_Runden(((BS1prs(i).koord.ay - BS1prs(i).koord.ey) / (BS1prs(i).koord.ax - BS1prs(i).koord.ex)), 3)) < 1 Then
                        bOk = False
                    End If

                End If

                If bOk = True Then
                    '/* Anfang auf Ende geschoben, kein Schraeg, Anford Edv      */
                    With BS1prs(i)
                        ALLG_SetzeBit(.jz, 1, 0)
                    End With
                Else

                    With BS1prs(i)
                        ALLG_SetzeBit(.kz, 64, 1)
                    End With
                    ''/*--* Stdptr wieder auf End-Pnr-Profil ------*/

                    If prstab(i).kode = 7 And BS1prs(i).stdptr < 5000 Then


                        Dim rupd As New Datenausbldupdate()

                        rupd.breite = MBZW_PFbreiteausSTD(1, ksFluegelaussenteilung)
                        rupd.ptr(1) = MBZW_PFprofnrausSTD(1, ksFluegelaussenteilung)

                        Rahmenaenderungensuchen(rupd, 1, 35, -1, "P", i, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)
                        '' nur zur Sicherheit, Zwischen-STD
                        BS1prs(i).breite = rupd.breite
                        BS1prs(i).stdptr = rupd.ptr(1)


                    End If
                End If
            End If
        Next i

        ' The Z-profile adjustment runs only when there are profiles, Anlf data exists and
        ' ALLG_RolladenMuellersFaehig allows it.
        If BS1z.prs > 0 And (BS1z.iAnzAnlfBld > 0 Or BS1z.iAnzAnlfPf > 0) Then
            If ALLG_RolladenMuellersFaehig() = True Then
                '/* Anpassung der Lage der Profile, die via Z-Prd gegenseitig festgelegt werden       */

                MBPF_LageAnpassungZprofil()

            End If
        End If

        ' The special-system shift runs only for the AluPlus material, after all other coordinates
        ' are final.
        If CSaftmerk.material.IsAluPlus Then
            '// Anpassung von Sondersystemen
            MBPF_Richtung_SonderAnpassung()
        End If

        csFehlerzeile = iMerkFehlerzeile '5.12.95


    End Sub

    ''' <summary>
    ''' Builds an axis-division table from a light-division table. With axis locks in a light
    ''' division, entries locked "A" or "S" are kept and unlocked runs are merged into one axis
    ''' entry by summing their fractions. Otherwise entries locked "F", "V" or "W" absorb the
    ''' following "U" entries.
    ''' </summary>
    Public Sub MBPF_SetzeAchsmassWerte(ByRef pbAchsmassBeiLicht As Boolean, ByRef piAnz As Short, ByRef ptVtab() As prsutlg, ByRef piAnzOrig As Short, ByRef ptVtabOrig() As prsutlg, ByRef piFehler As Short)
        '
        ' erzeugt Achsmasswerte aus Lichtmasswerten (für Teilung Richtung System)
        ' Uebergabeparameter: AchsmassBeiLicht, iAnz, VTab, iaznpu, vputab, Fehler
        '
        Dim i As Short, cAnz As Short

        Dim sBruch As String
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 34 '5.12.95

        sBruch = ""

        '//  Berechnung der neuen Werte der Vtab Eintragungen   

        If pbAchsmassBeiLicht = True Then

            i = 1

            Do
                piAnz = piAnz + 1
                ReDim Preserve ptVtab(piAnz)

                Initialize(ptVtab)

                ptVtab(piAnz) = ptVtabOrig(i).Clone
                '/* Umstellung in den automatischen Modus       */
                ptVtab(piAnz).teilung = ksAchsteilung

                '//  Nur Teilwerte in Buchstaben werden angepasst ('AS')  

                If InStr("AS", ptVtabOrig(i).sperre.ToString) > 0 Then
                    If ptVtabOrig(i).sperre = "A" Then
                        ptVtab(piAnz).sperre = " "c
                    End If
                Else
                    ' An entry that ends at a border ("B") is not merged with its successors.
                    If ptVtab(piAnz).typ2 <> "B" Then
                        '//  Teillichtmass wird in Achsmass integriert  
                        For cAnz = i + 1 To piAnzOrig
                            ' The merge stops at the next entry locked "A" or "S", or at one that
                            ' starts at a border.
                            If Not (InStr("AS", ptVtabOrig(cAnz).sperre.ToString) = 0 And ptVtabOrig(cAnz).typ1 <> "B") Then Exit For

                            '//  Übertragen der Koordinaten  
                            ptVtab(piAnz).koord2 = ptVtabOrig(cAnz).koord2
                            ptVtab(piAnz).typ2 = ptVtabOrig(cAnz).typ2

                            ptVtab(piAnz).merkmal2 = ptVtabOrig(cAnz).merkmal2
                            ptVtab(piAnz).ken2 = ptVtabOrig(cAnz).ken2

                            ptVtab(piAnz).nr2 = ptVtabOrig(cAnz).nr2

                            '//  Teilung integrieren  

                            sBruch = MBPF_BruecheSummieren(ptVtab(piAnz).eingabe.ToString, ptVtabOrig(cAnz).eingabe.ToString)
                            ' Results longer than 6 characters are rejected with error 660. For
                            ' example, "12/840" passes while "123/840" fails.
                            If Len(sBruch) > 6 Then '14.6.96, Errornumerierung ereinheitlicht
                                piFehler = 660
                                csFehlerzeile = iMerkFehlerzeile '5.12.95

                                Exit Sub
                            End If
                            ptVtab(piAnz).eingabe = sBruch
                            ' The input index jumps to the last merged entry, so the outer loop
                            ' continues after it.
                            i = cAnz
                        Next cAnz
                    End If
                End If
                i = i + 1
            Loop Until i > piAnzOrig
        Else

            i = 1

            Do
                piAnz = piAnz + 1
                ReDim Preserve ptVtab(piAnz)
                '//  wenn Achsmass integriert werden soll gibt es folgende Punkte  

                Initialize(ptVtab)

                ptVtab(piAnz) = ptVtabOrig(i).Clone
                '/* Umstellung in den automatischen Modus       */

                ptVtab(piAnz).teilung = ksAchsteilung

                ' Without axis locks, "F" becomes "B", "V" becomes "S" and "W" becomes blank. The
                ' following "U" entries are absorbed by copying only their end-side reference; the
                ' fraction is not changed.
                If InStr("FVW", ptVtabOrig(i).sperre.ToString) > 0 Then
                    If ptVtabOrig(i).sperre = "F" Then
                        ptVtab(piAnz).sperre = "B"c
                    ElseIf ptVtabOrig(i).sperre = "V" Then
                        ptVtab(piAnz).sperre = "S"c
                    Else
                        ptVtab(piAnz).sperre = " "c
                    End If

                    '//  Suchen der nächsten Teilung  

                    For cAnz = i + 1 To piAnzOrig
                        If ptVtabOrig(cAnz).sperre <> "U" Then Exit For

                        '//  Übertragen der Koordinaten  

                        ptVtab(piAnz).koord2 = ptVtabOrig(cAnz).koord2
                        ptVtab(piAnz).typ2 = ptVtabOrig(cAnz).typ2

                        ptVtab(piAnz).merkmal2 = ptVtabOrig(cAnz).merkmal2
                        ptVtab(piAnz).ken2 = ptVtabOrig(cAnz).ken2

                        ptVtab(piAnz).nr2 = ptVtabOrig(cAnz).nr2

                        i = cAnz
                    Next cAnz
                End If
                i = i + 1
            Loop Until i > piAnzOrig

        End If
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Sub
    ''' <summary>
    ''' Builds the light-division table that follows an axis pass. Without axis locks, every entry
    ''' becomes a sash-light division ("3") and stulp ranges get equal fractions. With axis locks,
    ''' unlocked runs share one common denominator and the "A" entries become borders.
    ''' </summary>
    Public Sub MBPF_SetzeLichtmassWerte(ByRef pbAchsmassBeiLicht As Boolean, ByRef piAnz As Short, ByRef ptVtab() As prsutlg, ByRef piAnzOrig As Short, ByRef ptVtabOrig() As prsutlg)
        '
        '//  erzeugt Lichtmasswerte aus Achsmasswerten (für Teilung Richtung System)
        '// übergabeparameter pbAchsmassbeilicht, piAnz, ptvtab,  piAnzOrig, ptVtabOrig
        '


        Dim iMerkAnfang, iAnzBruch, j, k, iZaehl As Short,
            iZaehlTeil, iMaxTeil, iMaxPos As Short

        Dim sBruch, ende As String


        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 36 '5.12.95

        sBruch = "" : ende = ""

        '// Existierendes Array löschen und neu aufbauen 

        piAnz = piAnzOrig

        ' The output table is rebuilt with the same count as the input, so entry j always
        ' corresponds to input entry j.
        ReDim ptVtab(piAnz)

        Initialize(ptVtab)

        For j = 1 To piAnzOrig

            ptVtab(j) = ptVtabOrig(j).Clone
            If pbAchsmassBeiLicht = False Then ptVtab(j).teilung = ksFluegellichtteilung
        Next j
        If pbAchsmassBeiLicht = True Then


            j = 1

            Do

                ' A run starts at an entry locked blank or "G". It extends over following blank or
                ' "G" entries that do not start at a border.
                If InStr(" G", ptVtab(j).sperre.ToString) > 0 Then

                    iMerkAnfang = j

                    For k = j + 1 To piAnz
                        If InStr(" G", ptVtab(k).sperre.ToString) > 0 And ptVtab(k).typ1 <> "B" Then
                            iMerkAnfang = k
                        Else
                            Exit For
                        End If

                    Next k


                    If iMerkAnfang > j Then

                        iZaehlTeil = 0

                        For k = j To iMerkAnfang
                            iZaehl = InStr(ptVtab(k).eingabe.ToString, "/")
                            If iZaehl > 0 Then
                                ' The numerators of the run are summed and become the shared
                                ' denominator. For example, "1/3" and "1/3" give a sum of 2, so
                                ' both become "1/2".
                                iZaehlTeil = iZaehlTeil + Val(Left(ptVtab(k).eingabe.ToString, iZaehl - 1))

                            End If
                        Next k


                        '//  von links nach rechts bzw. von oben nach unten die Teilung eintragen  

                        ende = CStr(iZaehlTeil)

                        For k = j To iMerkAnfang
                            iZaehl = InStr(ptVtab(k).eingabe.ToString, "/")

                            If iZaehl > 0 Then
                                ptVtab(k).eingabe = Left(ptVtab(k).eingabe.ToString, iZaehl) & ende

                            End If
                        Next k
                    End If
                    j = iMerkAnfang
                End If
                j = j + 1
            Loop Until j > piAnz

            ' Each "A" entry is unlocked and turned into a border on both ends. Its neighbours'
            ' facing ends become borders too, so the next pass treats it as a fixed reference.
            For j = 1 To piAnz
                If ptVtab(j).sperre = "A" Then
                    ptVtab(j).sperre = " "c
                    ptVtab(j).typ1 = "B"c : ptVtab(j).typ2 = "B"c

                    If j > 1 Then
                        ptVtab(j - 1).typ2 = "B"c

                    End If

                    If j < piAnz Then
                        ptVtab(j + 1).typ1 = "B"c

                    End If

                End If
            Next j
        Else


            j = 1

            Do

                ' An entry locked "F", "V" or "W" opens a stulp range. It becomes unlocked with a
                ' border at its start and takes its end reference from the next entry.
                If InStr("FVW", ptVtab(j).sperre.ToString) > 0 Then
                    iMaxPos = 1

                    Dim tStulpbereich(1) As Stulpbereich
                    Initialize(tStulpbereich)

                    tStulpbereich(iMaxPos).iAnfang = j : tStulpbereich(iMaxPos).iEnde = j

                    ptVtab(j).sperre = " "c
                    ptVtab(j).typ1 = "B"c
                    ptVtab(j).koord2 = ptVtab(j + 1).koord1
                    If j > 1 Then
                        ptVtab(j - 1).typ2 = "B"c
                    End If
                    '/* Pruefe ob nach F gleich weitere U Teilungen */
                    '/*  nur bei stehenden Stulpen                  */
                    '/*  allerdings gilt A kein Nachfolger von V oder F daher */

                    iZaehlTeil = j
                    For iZaehl = j + 1 To piAnz
                        If ptVtab(iZaehl).sperre <> "U" Then
                            Exit For

                        Else


                            ' A following "U" entry with merkmal1 "s" starts a new range. Other
                            ' "U" entries extend the current range.
                            If ptVtab(iZaehl).merkmal1 = "s" Then
                                '/* Stehender Stulp     */
                                iMaxPos = iMaxPos + 1

                                ReDim Preserve tStulpbereich(iMaxPos)
                                Initialize(tStulpbereich)

                                tStulpbereich(iMaxPos).iAnfang = iZaehl

                            End If
                            tStulpbereich(iMaxPos).iEnde = iZaehl
                            ptVtab(iZaehl).sperre = " "c
                            iZaehlTeil = iZaehl
                        End If
                    Next iZaehl

                    For iAnzBruch = 1 To iMaxPos

                        ' Each entry gets 1/(number of ranges × length of its range). For example,
                        ' two ranges of 2 entries each give "1/4" to all four entries.
                        iMaxTeil = iMaxPos * (tStulpbereich(iAnzBruch).iEnde - tStulpbereich(iAnzBruch).iAnfang + 1)

                        sBruch = "1/" & iMaxTeil
                        For iZaehl = tStulpbereich(iAnzBruch).iAnfang To tStulpbereich(iAnzBruch).iEnde

                            ptVtab(iZaehl).eingabe = sBruch
                        Next iZaehl
                    Next iAnzBruch



                    ' After the group its last entry ends at a border and the next entry starts at
                    ' one, unless the group reaches the end of the table.
                    If iZaehlTeil < piAnz Then
                        ptVtab(iZaehlTeil).typ2 = "B"c
                        ptVtab(iZaehlTeil + 1).typ1 = "B"c

                    End If
                    j = iZaehlTeil
                End If
                j = j + 1
            Loop Until j > piAnz
        End If
        csFehlerzeile = iMerkFehlerzeile '5.12.95


    End Sub
    ''' <summary>
    ''' Returns the seat letter ("F" or "X") that the profile has in its corners, or a blank. Both
    ''' corners are checked, so a match in the end corner replaces one from the start corner.
    ''' </summary>
    Public Function MBPF_SitzinEcke(ByRef piPnr As Short) As String
        Dim iEcke(2) As Short

        Dim i, j As Short
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 38 '5.12.95


        MBPF_SitzinEcke = Space(1)
        iEcke(1) = prstab(piPnr).nr1
        iEcke(2) = prstab(piPnr).nr2
        For i = 1 To 2
            ' Only entries of kind "P" that name this profile count. Other seat values are
            ' ignored.
            For j = 1 To eckentab(iEcke(i)).anz
                If eckentab(iEcke(i)).zutr(j).kenn = "P" And eckentab(iEcke(i)).zutr(j).nr = piPnr Then
                    '/* Zum Profil passend     */

                    If InStr("FX", eckentab(iEcke(i)).zutr(j).sitz.ToString) > 0 Then
                        MBPF_SitzinEcke = eckentab(iEcke(i)).zutr(j).sitz.ToString
                        Exit For
                    End If

                End If
            Next j
        Next i
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Function
    ''' <summary>
    ''' Collects the bars in one field that run in the division direction and appends one bar part
    ''' per distinct position to the division list. Each bar part gets half its width as the
    ''' deduction on both sides.
    ''' </summary>
    Public Sub MBPF_SprossenAufnehmen(ByRef piBlockNr As Short, ByRef piZaeSpr As Short(), ByRef psWohin As String, ByRef psPR As String, ByRef piFeldNr As Short, ByRef piAnzTT As Short, ByRef piMerkTT As Short, ByRef ptTeile As TTeilungsTeil())
        '/*************************************************************/
        '/* teilt jeweils das letzte Feld in einem Block in Sprossen  */
        '/* Uebergabeparameter piBlockNr= gerade zu verarbeitender    */
        '/*            block                                          */
        '/*                    psPR    = gerade zu verarbeitendes     */
        '/*                              Pfosten/Riegel               */
        '/*                    piFeldNr= Feldnummer auf das Sprossen  */
        '/*                        gehaengt werden sollen             */
        '/*                    piMerkTT = Idx vorletzte Sprosse       */
        '/*                    piAnzTT = Anzahl Sprossen              */
        '/*                    ptTeile = Sprossen                     */
        '/*************************************************************/


        Dim i As Short, j As Short, iAuf As Short,
            iFeldTmp As Short
        Dim bNeu As Boolean
        Dim eX As Single
        Dim sKz As String

        Dim iMerkFehlerzeile As Integer         '5.12.95

        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 40 '5.12.95

        Dim spgg(1) As TSprosseProBlock
        Initialize(spgg)

        sKz = ""

        ' Posts take bars whose first type and course together read "l1", and transoms take "l3".
        If psPR = "P" Then
            sKz = "l1"
        Else

            sKz = "l3"
        End If
        For i = 1 To BSz.sprosse

            For j = 1 To 5
                If Mid$(BSspr(i).feldnr.ToString, j, 1) = Chr(0) Then Exit For
            Next j

            iFeldTmp = ALLG_SprossenTyp(i)

            ' Bars with kz "F", bar type 3 or bit 2 of kz are left out.
            If BSspr(i).kz.ToString <> "F" And iFeldTmp <> 3 Then
                If (Asc_C(BSspr(i).kz) And 2) = 0 Then
                    ' The field number is held in the character code of the first character of
                    ' feldnr.
                    If piFeldNr = Asc_C(Left$(BSspr(i).feldnr.ToString, 1)) Then

                        If BSspr(i).typ(1).ToString & BSspr(i).kurs.ToString = sKz Then

                            '*** Teilwert ermitteln  
                            If psPR = "P" Then
                                ' The bar position is the midpoint of its two side lines, in x for
                                ' posts and in y for transoms.
                                eX = (BSspr(i).seiteLiRe(1).ax + BSspr(i).seiteLiRe(2).ax) / 2
                            Else

                                eX = (BSspr(i).seiteLiRe(1).ay + BSspr(i).seiteLiRe(2).ay) / 2
                            End If
                            bNeu = True
                            For j = 1 To iAuf
                                ' Positions within 0.1 count as the same bar and keep the larger
                                ' width. For example, bars at 400.00 and 400.05 with widths 20 and
                                ' 24 give one entry of width 24.
                                If Math.Abs(spgg(j).eXY - eX) < 0.1 Then
                                    '/* bereits in Feld vorhanden */

                                    bNeu = False
                                    If BSspr(i).breite > spgg(j).eBreite Then


                                        spgg(j).eBreite = BSspr(i).breite
                                    End If

                                    Exit For
                                End If
                            Next j
                            If bNeu = True Then
                                iAuf = iAuf + 1

                                ReDim Preserve spgg(iAuf)
                                Initialize(spgg)


                                spgg(iAuf).eBreite = BSspr(i).breite
                                spgg(iAuf).eXY = eX
                            End If
                        End If
                    End If
                End If
            End If
        Next i

        ' The number of distinct bar positions is stored for the block. MBPF_PassivePRaufnehmen
        ' uses it later.
        piZaeSpr(piBlockNr) = iAuf


        For i = 1 To iAuf
            piAnzTT = piAnzTT + 1
            ReDim Preserve ptTeile(piAnzTT)

            Initialize(ptTeile)

            ptTeile(piAnzTT).sKz = "S"c


            ptTeile(piAnzTT).iBlockNr = piBlockNr


            '**  Schritt 5 : Einhängen an die Teilung
            ptTeile(piAnzTT).eAbzug(0) = spgg(i).eBreite / 2
            ptTeile(piAnzTT).eAbzug(1) = ptTeile(piAnzTT).eAbzug(0)

            ' Each bar part is linked relative to piMerkTT in the direction psWohin, so the bars
            ' sit in the list next to the part of their field.
            MBPF_TeilVerpointerung(psWohin, piAnzTT, piMerkTT, ptTeile)
            '**  Aufnehmen der Sprosse in die interne Teilkuenotentabelle  
        Next i
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Sub
    ''' <summary>
    ''' Returns the head of the part list, which is the first part with no predecessor (iPtrZ = 0).
    ''' It returns 0 when there are no parts.
    ''' </summary>
    Public Function MBPF_StartTeil(ByRef piAnzTT As Short, ByRef ptTeile As TTeilungsTeil()) As Short
        '/*************************************************************/
        '/* setzt in jedem Block den Anfangsteilungsteil nach oben    */
        '/*  bzw. links und gibt den Idx des 'ersten' Teils Retour    */
        '/* übergabeparameter : iAnzTT    = Anzahl Teilungsteile      */
        '/*                     ptTeile   =Teilungsteile              */
        '/*  siehe : MBPF_teilung()                                   */
        '/*  verwandte : keine                                        */
        '/*************************************************************/

        Dim i As Short
        Dim iMerkFehlerzeile As Integer         '5.12.95

        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 42 '5.12.95

        For i = 1 To piAnzTT
            If ptTeile(i).iPtrZ = 0 Then
                MBPF_StartTeil = i
                Exit For
            End If
        Next i
        csFehlerzeile = iMerkFehlerzeile '5.12.95

    End Function

    ''' <summary>
    ''' Works through one division table. It repeatedly finds the next start entry (typ1 "B") and
    ''' the next end entry (typ2 "B"), skipping entries locked "S" or "V". Each span whose first
    ''' profile is still open gets its two reference values and is evaluated. A negative error ends
    ''' the call silently, and a positive error ends the loop.
    ''' </summary>
    Public Sub MBPF_teilung(ByRef psPR As String, ByRef piAnz As Short, ByRef ptVtab() As prsutlg, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piAnzGrz As Short, ByRef ptBergrz() As berechnungbildgrenzen, ByRef piFehler As Short, Optional ByRef pbAchsmassBeiLicht As Boolean = False)
        '
        ' liefert Systemausrichtung
        ' übergabeparameter : PR   = Kennzeichen für Pfosten oder Riegel
        '                     iAnz = Anzahl der Teilungen
        '                     vtab = Tabelle mit den Prs
        '                     nnr  = Tabellen mit den schon ausgerichteten Ps
        '                     anfp = Tabellen mit den schon Angefangene
        '                     piAnzGrz, ba = Grenzen Zwischenbilder
        '                     fehler = Fehlervariable

        Dim iMerkFehlerzeile As Integer
        iMerkFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 44

        Dim i As Short, iEnde As Short,
            iStart As Short
        Dim eAnf, eEnd As Single
        Dim sTeil As New String(ChrW(0), 1)

        piFehler = 0
        iStart = 0 : iEnde = 0

        Do

            ' The search always continues after the last start, so every start entry is used at
            ' most once. When none is left, the table is done.
            For i = iStart + 1 To piAnz

                If ptVtab(i).typ1 = "B" And ptVtab(i).sperre <> "S" And ptVtab(i).sperre <> "V" Then
                    iStart = i
                    Exit For
                End If
            Next i
            If i > piAnz Then
                Exit Do
            End If

            'Markierung welche Teilung
            sTeil = ptVtab(iStart).teilung
            ' Types above "2" fall back to frame-light ("2") when no field overview exists or when
            ' merkmal9 bit 1 or merkmal3 bit 64 is set. merkmal3 bit 64 is then cleared and aktion
            ' bit 4 is set.
            If sTeil > "2" Then

                If BSz.feldueb = 0 OrElse (BSz.feldueb > 0 AndAlso (Asc_C(CSaftmerk.merkmal9) And 1) = 1 OrElse (Asc_C(CSaftmerk.merkmal3) And &H40) > 0) Then
                    ' Neue Teilung
                    With CSaftmerk
                        ALLG_SetzeBit(.merkmal3, 64, 0)
                    End With
                    sTeil = "2"
                    If (gtVarAllg.bVarianteAktiv) Then gtVarAllg.bKeinePruefung = True
                    With CSaftmerk
                        ALLG_SetzeBit(.aktion, 4, 1)
                    End With
                End If
            End If

            ' A bar division without bars, but with user bar pointers, is treated as a sash-light
            ' division ("3"), and aktion bits 4 and 16 are set.
            If sTeil = "4" And BSz.sprosse = 0 And (BSsprbenutzer(1).zptr <> 0 Or BSsprbenutzer(1).wptr <> 0) Then
                sTeil = "3"
                With CSaftmerk
                    ALLG_SetzeBit(.aktion, 4 + 16, 1)
                End With

            End If


            For i = iEnde + 1 To piAnz
                If ptVtab(i).typ2 = "B" And ptVtab(i).sperre <> "S" And ptVtab(i).sperre <> "V" Then
                    iEnde = i
                    Exit For
                End If
            Next i
            ' Only spans whose end comes after their start are evaluated.
            If iEnde > iStart Then

                ' Spans whose first profile is already aligned are skipped, so repeated rounds do
                ' not move profiles twice.
                If pbNochNichtRichtung(ptVtab(iStart).nr2) Then

                    ' A negative error means a reference is not aligned yet. The routine returns
                    ' at once and leaves the rest of the table to the next round of MBPF_Richtung.
                    eAnf = MBPF_GrenzwertBezug(sTeil, ptVtab(iStart), psPR, "A", pbNochNichtRichtung, piAnzGrz, ptBergrz, piFehler)
                    If piFehler < 0 Then

                        csFehlerzeile = iMerkFehlerzeile

                        Exit Sub
                    End If
                    eEnd = MBPF_GrenzwertBezug(sTeil, ptVtab(iEnde), psPR, "E", pbNochNichtRichtung, piAnzGrz, ptBergrz, piFehler)

                    If piFehler < 0 Then

                        csFehlerzeile = iMerkFehlerzeile

                        Exit Sub
                    End If

                    MBPF_TeilungAuswerten(psPR, sTeil, eEnd, eAnf, iStart, iEnde, ptVtab, pbNochNichtRichtung, pbNochNichtAnfende, piFehler, pbAchsmassBeiLicht)

                    If piFehler > 0 Then Exit Do

                End If

            End If
        Loop

        csFehlerzeile = iMerkFehlerzeile

    End Sub
    ''' <summary>
    ''' Distributes one span between two reference values over its division parts and writes each
    ''' part's coordinate to the matching profiles. Fixed values are placed first, and the rest is
    ''' shared out by the fractions. Each part's deductions shift its coordinate, and error 212 is
    ''' returned when the fixed values do not fit the span.
    ''' </summary>
    Public Sub MBPF_TeilungAuswerten(ByRef psPR As String, ByRef psTeilungsArt As String, ByRef peMaxWert As Single, ByRef peMinWert As Single, ByRef piStartWert As Short, ByRef piEndWert As Short, ByRef ptVtab() As prsutlg, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piFehler As Short, ByRef pbAchsmassBeiLicht As Boolean)
        '/*************************************************************/
        '/* System eines Konstruktionspfosten/Riegels ausrichten      */
        '/*  übergabeparameter : psTeilungsArt = Art der Teilung      */
        '/*                      psPR        = Kennzeichen Pfosten od */
        '/*                                    Riegel                 */
        '/*                      ptvtab()    = Tabelle mit den Teilungsinfos*/
        '/*                      nnr()       = Tabelle mit den bereits ausgerichteten Profilen*/
        '/*                      piFehler    = ZurückGabeParameter der Fehlernr */
        '/*                                     <=0 = Fehler in Helpfunktion */
        '/*                                     >0 = ausgerichtete Profile */
        '/*                      anfp()      = Anfangspunkt tlt Prof.    */
        '/*************************************************************/

        Dim iMerkFehlerzeile As Integer
        iMerkFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 46

        Dim i As Short, j As Short,
            k As Short,
            iTeile As Short, iStartTeil As Short,
            iEbWaag As Short, iEbSenk As Short,
            iMerkEb As Short,
            iMerkGrz As Short,
            iFeldNr As Short, iFeldSeite As Short,
            iRichtung As Short 'Abhängigkeit von psPr
        Dim rEndMinWert, rmerkeMin, rTeilAbst, rtmp0 As Single
        Dim ptHilfpruefarr(1) As TPassivePR
        Initialize(ptHilfpruefarr)
        Dim ptTeile(1) As TTeilungsTeil
        Initialize(ptTeile)
        Dim iAnzTT As Short, iAnzPassPR As Short
        Dim sErg, sLage As String
        Dim iStartTefi As Short
        Dim iaPrStart(1), iaSprStart(1) As Short

        sErg = ""

        ' Transoms count downwards from the start value, so every offset is multiplied by -1.
        iRichtung = 1
        If psPR = "R" Then


            iRichtung = -1


        End If
        '/*  Teilungsmasse bereitstellen */

        rTeilAbst = Math.Abs(peMaxWert - peMinWert)

        Select Case psTeilungsArt
            Case ksAchsteilung '/*  Wand-Wand   */

                ' An axis division makes one part per table entry, linked in table order. No
                ' deductions apply.
                iAnzTT = piEndWert - piStartWert + 1

                ReDim ptTeile(iAnzTT)

                Initialize(ptTeile)

                For i = piStartWert To piEndWert

                    k = (i - piStartWert) + 1
                    '/* erst mal Teilungsteil basteln            */
                    ptTeile(k).sKz = GetChar(psPR) : ptTeile(k).tVtab = ptVtab(i).Clone


                    ptTeile(k).iPtrW = k + 1
                    ptTeile(k).iPtrZ = k - 1

                Next i
                ptTeile(iAnzTT).iPtrW = 0
                iStartTeil = 1
            Case ksRahmenlichtteilung, ksFluegellichtteilung, ksSprossenteilung, ksFluegelaussenteilung ' Rahmen/Fluegellicht, Sprossen, FluegelAussenteilung

                ' For posts the horizontal plane stays fixed while the vertical plane advances
                ' from part to part. For transoms it is the other way round.
                If psPR = "P" Then
                    iMerkEb = CSaftmerk.webene
                    iEbWaag = iMerkEb
                Else
                    iMerkEb = CSaftmerk.sebene
                    iEbSenk = iMerkEb

                End If
                iTeile = 1
                For i = piStartWert To piEndWert

                    iAnzTT = iAnzTT + 1

                    ReDim Preserve ptTeile(iAnzTT)

                    Initialize(ptTeile)

                    ' The last entry is made the block end "B". Every other entry becomes a post
                    ' or transom part appended at the tail of the list.
                    If i = piEndWert Then
                        ptTeile(iAnzTT).sKz = "B"c
                    Else

                        ptTeile(iAnzTT).sKz = GetChar(psPR)
                    End If

                    ptTeile(iAnzTT).iBlockNr = iTeile
                    ptTeile(iAnzTT).tVtab = ptVtab(i).Clone
                    '/* erst mal Teilungsteil basteln            */
                    MBPF_TeilVerpointerung("N", iAnzTT, 0, ptTeile)
                    '/*  Neueinträge Profile Mit Zpr nicht berücksi.
                    If ptVtab(i).merkmal2 = "j" Then
                        ' A profile end ("j") adds the profile's half widths as deductions, using
                        ' the plane number plus 1000. The same-line profiles are updated with that
                        ' plane as well.
                        iMerkGrz = 1000 + iMerkEb

                        If pbAchsmassBeiLicht = True Then

                            ' Achsmaßteilung es soll ohne dmm gerechnet  
                            If i = piStartWert Or i = piEndWert Then iMerkGrz = iMerkEb

                        End If
                        MBPF_breitePF(ptVtab(i).nr2, iMerkGrz, ptTeile(iAnzTT).eAbzug(0), ptTeile(iAnzTT).eAbzug(1), BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)
                        MBPF_UpdateGleicheLage(psPR, ptVtab(i).nr2, ptVtab(i).koord2, iMerkGrz)

                    End If

                    If ptVtab(i).merkmal2 <> "n" Then


                        If psTeilungsArt >= ksFluegellichtteilung Then

                            If psPR = "P" Then

                                ' The plane after the profile is looked up from its coordinate, so
                                ' the field to the left of the profile can be found.
                                iEbSenk = MBPF_ebeneausPR(ptVtab(i).koord2, CSanzseb, ebenes)

                            Else

                                iEbWaag = MBPF_ebeneausPR(ptVtab(i).koord2, CSanzweb, ebenew)

                            End If
                            If MBPF_FlgSystemAusUpdate(psPR, "L", " ", ptVtab(i).nr2, iEbWaag, iEbSenk, iFeldNr, iFeldSeite) > 0 Then


                                ' The left field's glass or sash deduction is added to the part's
                                ' left side. The last entry does not get this deduction.
                                If i < piEndWert Then

                                    If psTeilungsArt = ksFluegelaussenteilung Then
                                        ptTeile(iAnzTT).eAbzug(0) = ptTeile(iAnzTT).eAbzug(0) + MBPF_AbzugFlgAussenteilung(ptVtab(i).nr2, iFeldNr, iFeldSeite)
                                    Else

                                        ptTeile(iAnzTT).eAbzug(0) = ptTeile(iAnzTT).eAbzug(0) + MBPF_AbzugGlasteilung(ptVtab(i).nr2, iFeldNr, iFeldSeite)

                                    End If
                                End If


                            End If
                            iStartTefi = iAnzTT 'Falls bereits ein Pfosten als Ps eingesetzt wurde, kann ich weiterhin auf den vorigen Pfosten teilungsbezogen aufschalten
                            If psTeilungsArt = ksSprossenteilung Then
                                ' In a bar division, the field's bars are inserted before the
                                ' current part, and their count is stored for this block.
                                MBPF_SprossenAufnehmen(iTeile, iaSprStart, "V", psPR, iFeldNr, iAnzTT, iStartTefi, ptTeile)

                            End If

                            If psPR = "P" Then

                                iEbSenk = iEbSenk + 1

                            Else

                                iEbWaag = iEbWaag + 1

                            End If
                            If i < piEndWert Then

                                ' Each entry except the last opens a new block, and the start
                                ' arrays grow with it.
                                iTeile = iTeile + 1

                                ReDim Preserve iaPrStart(iTeile)

                                ReDim Preserve iaSprStart(iTeile)

                                ' The field to the right of the profile adds its deduction to the
                                ' right side of the current part.
                                If MBPF_FlgSystemAusUpdate(psPR, "R", " ", ptVtab(i).nr2, iEbWaag, iEbSenk, iFeldNr, iFeldSeite) > 0 Then

                                    If psTeilungsArt = ksFluegelaussenteilung Then
                                        ptTeile(iStartTefi).eAbzug(1) = ptTeile(iStartTefi).eAbzug(1) + MBPF_AbzugFlgAussenteilung(ptVtab(i).nr2, iFeldNr, iFeldSeite)
                                    Else

                                        ptTeile(iStartTefi).eAbzug(1) = ptTeile(iStartTefi).eAbzug(1) + MBPF_AbzugGlasteilung(ptVtab(i).nr2, iFeldNr, iFeldSeite)

                                    End If
                                End If
                            End If
                        Else

                            If psTeilungsArt = ksRahmenlichtteilung Then


                                If i < piEndWert Then

                                    iTeile = iTeile + 1

                                    ReDim Preserve iaPrStart(iTeile)

                                    ReDim Preserve iaSprStart(iTeile)
                                End If
                            End If
                        End If

                    End If
                Next i



                '     Standardverarbeitung
                '/****************************************************************/
                '/* übergabeparameter: psTeilungsArt = Teilungsart               */
                '/*                    psPR  = Pfosten / Riegel                  */
                '/*                    peMinWert, peMaxwert = Grenzwerte des Pr  */
                '/*                    ptvtab = Teilungstabelle des Pr           */
                '/*                    piStartWert = Anfangstcx-Teileintrag      */
                '/*                    piEndWert    = Endtcx-Teileintrag         */
                '/*                    piFehler = Zurückgeben Konvertierung      */
                '/*************************************************************/
                sErg = "1/" & iAnzTT

                ' Walks the list from the head up to the block end "B", subtracting all deductions
                ' from the span. In a bar division every part gets the equal share "1/n", where n
                ' is the part count.
                iStartTeil = MBPF_StartTeil(iAnzTT, ptTeile)
                iTeile = iStartTeil
                Do
                    rTeilAbst = rTeilAbst - ptTeile(iTeile).eAbzug(0) - ptTeile(iTeile).eAbzug(1)

                    If psTeilungsArt = ksSprossenteilung Then


                        ptTeile(iTeile).tVtab.eingabe = sErg

                    End If

                    iTeile = ptTeile(iTeile).iPtrW
                Loop While (iTeile <> 0) AndAlso ptTeile(iTeile).sKz <> "B" ' Um beim Aufruf des passiven Teils nochmals durchzuführen

                ' Passive posts and transoms are added using the blocks' PR and bar counts. iTeile
                ' here holds the part where the walk stopped.
                MBPF_PassivePRaufnehmen(psPR, iTeile, iaPrStart, iaSprStart, iAnzPassPR, ptHilfpruefarr, iAnzTT, ptTeile, ptVtab)

        End Select

        '/*************************************************************/
        '/*                                                           */
        '/*                  Nachbearbeitung                          */
        '/*                                                           */
        '/*************************************************************/

        Dim ptHilfarr(iAnzTT) As String
        Initialize(ptHilfarr, "")
        Dim ptnrarr(iAnzTT) As Short, iprnrarr(iAnzTT) As Short
        Dim ibrickat, ibrickanzahl As Short,
            iDenTcx As Short,
            iStartPak As Short
        Dim rAbzug As Single

        ''//  Initialisierung eines Hilfsarray für die Werte (Zwischenspeicherung der Teilungen)  

        ibrickanzahl = 0
        ibrickat = 0
        rAbzug = 0

        '//  initialisieren der Zwischenwerte zur Zuweisung der Brückeninverse 
        iStartPak = MBPF_StartTeil(iAnzTT, ptTeile)
        ' Every part in list order is sorted into one of three groups. A fraction "z/n" is a share
        ' ("B"), a non-blank entry is a fixed value ("M") whose wert is summed, and an empty entry
        ' takes whatever remains ("F").
        i = iStartPak : iDenTcx = 0
        Do
            iDenTcx = iDenTcx + 1
            '** Ermitteln des Teilungsteilungsbruches  
            j = InStr(ptTeile(i).tVtab.eingabe.ToString, "/")
            If j > 0 Then
                iprnrarr(iDenTcx) = Val(Mid$(ptTeile(i).tVtab.eingabe.ToString, j + 1))
                ptnrarr(iDenTcx) = Val(Left$(ptTeile(i).tVtab.eingabe.ToString, j - 1))
                ibrickanzahl = ibrickanzahl + 1
                ptHilfarr(iDenTcx) = "B"

            ElseIf (ptTeile(i).tVtab.eingabe > Space(ptTeile(i).tVtab.eingabe.Length)) Then

                ibrickat = ibrickat + 1

                rAbzug = rAbzug + ptTeile(i).tVtab.wert

                ptHilfarr(iDenTcx) = "M"

            Else
                ptHilfarr(iDenTcx) = "F"


            End If
            i = ptTeile(i).iPtrW
        Loop While (i <> 0) AndAlso (ptTeile(i).sKz <> "B" OrElse ptTeile(i).tVtab.wert <> 0)

        ' If the fixed values exceed the remaining span (by more than 0.1 in axis mode, or by 0.1
        ' or more otherwise), the span cannot be divided and error 212 is returned.
        If ((psTeilungsArt = ksAchsteilung) AndAlso ((rAbzug - rTeilAbst) > 0.1)) OrElse ((psTeilungsArt <> ksAchsteilung) AndAlso ((rAbzug - rTeilAbst) >= 0.1)) Then
            piFehler = 212
            csFehlerzeile = iMerkFehlerzeile

            Exit Sub

        End If

        '//  Nachdem alle Brückeninversen ermittelt worden sind erfolgt nun die Berechung von Brückenrelationen  
        ' Wenn es Brücken gibt, ist Grund die Differenz T.teilungsabstand-Sum(eingegebenen EingabeWerte)
        ' MarkeTCX1
        If ibrickanzahl > 0 Then rEndMinWert = rTeilAbst - rAbzug
        rmerkeMin = peMinWert

        i = iStartPak : iDenTcx = 0
        Do
            iDenTcx = iDenTcx + 1
            sLage = ptHilfarr(iDenTcx)

            Select Case sLage


                Case "B"
                    ' Example: start 0, free 1000 and a part "1/4" give 250. With a left deduction
                    ' of 15 the part lies at 265, and the next part starts at 265 + 15 = 280.
                    rtmp0 = rmerkeMin + iRichtung * ptnrarr(iDenTcx) * rEndMinWert / iprnrarr(iDenTcx)


                Case "M"
                    rtmp0 = rmerkeMin + iRichtung * ptTeile(i).tVtab.wert

                Case "F"
                    '//  Falls kein Anpassung, Abzug  
                    ' MarkeTCX2
                    rtmp0 = rmerkeMin + iRichtung * (rTeilAbst - rAbzug)
            End Select

            '//  Anhängen der Mutterabzüge für Glasteilung an den Grenzwert Anfang  

            rtmp0 = rtmp0 + iRichtung * ptTeile(i).eAbzug(0)
            '//  PFEILRICHTUNG anpassen  
            rmerkeMin = rtmp0 + iRichtung * ptTeile(i).eAbzug(1)

            ' Posts move every vertical profile on their pixel line, and transoms every horizontal
            ' one. piPnr = 0 disables the seat check.
            If ptTeile(i).sKz = "P" Then
                MBPF_gleichsenkrecht(0, rtmp0, ptTeile(i).tVtab.koord2, pbNochNichtRichtung, pbNochNichtAnfende)
            ElseIf ptTeile(i).sKz = "R" Then
                MBPF_gleichwaagrecht(0, rtmp0, ptTeile(i).tVtab.koord2, pbNochNichtRichtung, pbNochNichtAnfende)
            End If
            i = ptTeile(i).iPtrW
        Loop While (i <> 0) AndAlso (ptTeile(i).sKz <> "B") ' Bei Sprosse nur bis 'Ende' bearbeiten für eigene Pr-Teilung

        csFehlerzeile = iMerkFehlerzeile

    End Sub
    ''' <summary>
    ''' Links part piIdxNeu into the doubly linked list (iPtrW forward, iPtrZ backward). "V" inserts
    ''' it before piIdx, or before the head when piIdx is 0. Any other direction inserts it after
    ''' piIdx, or after the first part without a successor. The first part (index 1) needs no links.
    ''' </summary>
    Public Sub MBPF_TeilVerpointerung(ByRef psRicht As String, ByRef piIdxNeu As Short, ByRef piIdx As Short, ByRef ptTeile As TTeilungsTeil())
        '/*******************************************************/
        '/* Verpointerung, bei Neuanfgnege  - V vor - Z zurück */
        '/* übergabeparameter : psRicht    = Richtung der Verpointerung */
        '/*                     piIdxNeu   = Neuer Idx            */
        '/*                     piIdx      = Pointeridx           */
        '/*                     ptTeile    = Idx des Elements     */
        '/*******************************************************/


        Dim i As Short, iIdx As Short
        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95


        csFehlerzeile = klModulID + 48 '5.12.95

        If piIdxNeu > 1 Then
            iIdx = piIdx
            If iIdx = 0 Then
                If psRicht = "V" Then
                    iIdx = MBPF_StartTeil(piIdxNeu, ptTeile)
                Else
                    For i = 1 To piIdxNeu
                        If ptTeile(i).iPtrW = 0 Then
                            iIdx = i
                            Exit For
                        End If
                    Next
                End If
            End If


            If psRicht = "V" Then
                ptTeile(piIdxNeu).iPtrW = iIdx

                ' Example: list 1→2, insert 3 with "V" at 2. Part 3 points forward to 2 and back
                ' to 1, 1 now points to 3 and 2 back to 3, giving 1→3→2.
                If ptTeile(iIdx).iPtrZ > 0 Then
                    ptTeile(piIdxNeu).iPtrZ = ptTeile(iIdx).iPtrZ
                    ptTeile(ptTeile(iIdx).iPtrZ).iPtrW = piIdxNeu
                End If
                ptTeile(iIdx).iPtrZ = piIdxNeu
            Else

                ' Mirror case: the new part follows iIdx and takes over its old successor, if
                ' there is one.
                ptTeile(piIdxNeu).iPtrZ = iIdx

                If ptTeile(iIdx).iPtrW > 0 Then

                    ptTeile(piIdxNeu).iPtrW = ptTeile(iIdx).iPtrW
                    ptTeile(ptTeile(iIdx).iPtrW).iPtrZ = piIdxNeu
                End If
                ptTeile(iIdx).iPtrW = piIdxNeu
            End If
        End If
        csFehlerzeile = iMerkFehlerzeile

    End Sub
    ''' <summary>
    ''' Calls MBPF_breitePF for every other profile on the same pixel line as piPnr, vertical
    ''' profiles for posts and horizontal ones for transoms. Planes of 1000 and above pass the base
    ''' 1000, and lower planes pass 0.
    ''' </summary>
    Public Sub MBPF_UpdateGleicheLage(ByRef psPR As String, ByRef piPnr As Short, ByRef piKoord As Short, ByRef piEbene As Short)
        '
        '/*****************************************************************/
        '/* UpdateWerte auf system- oder rahmendefinierende Profile      */
        '/* Uebergabeparameter   : psPR   Pfosten/Riegel R/P  /           */
        '/*                        piPNr  Profilnummer innerhalb Prs      */
        '/*                        piKoord Koordinatenwert                */
        '/*                        piEbene = neuerBezugswert              */
        '/*****************************************************************/
        '

        Dim i As Short,
            iB As Short
        Dim ee As Single, eSa As Single
        Dim iMerkFehlerzeile As Integer         '5.12.95

        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 50 '5.12.95


        If piEbene >= 1000 Then
            iB = 1000
        Else
            iB = 0
        End If

        If psPR = "P" Then
            For i = 1 To anzprs
                If i <> piPnr Then

                    ' The same vertical filter as in MBPF_gleichsenkrecht: odd kode below 7, so
                    ' slanted profiles are excluded.
                    If prstab(i).kode Mod 2 = 1 And prstab(i).kode < 7 Then
                        If prstab(i).ax = piKoord Then
                            ee = 0 : eSa = 0


                            MBPF_breitePF(i, iB, ee, eSa, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)

                        End If
                    End If

                End If
            Next i
        Else

            For i = 1 To anzprs
                If i <> piPnr Then

                    If prstab(i).kode Mod 2 = 0 Then
                        If prstab(i).ay = piKoord Then
                            eSa = 0 : ee = 0
                            MBPF_breitePF(i, iB, eSa, ee, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)


                        End If
                    End If
                End If


            Next i
        End If


        csFehlerzeile = iMerkFehlerzeile '5.12.95
    End Sub

    ''' <summary>
    ''' Shifts special AluPlus profiles sideways by half the width difference to their partner. A
    ''' profile qualifies when it sits with seat "F" as the third entry in a corner shared by two
    ''' other profiles, and it is linked through idps to exactly one other profile. Bit 4 of iz
    ''' marks the profiles that were shifted.
    ''' </summary>
    Public Sub MBPF_Richtung_SonderAnpassung()
        Dim iEcknr(1) As Short
        Dim psRi As Short

        Dim i, iPfSeite, iPfArr, iNachbar As Short, bPf(1) As Short,
            iAnzSonder As Short
        Dim m, mn, mo, p, q As Single


        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 52 '5.12.95


        For i = 1 To BS1z.prs
            ' The mark is cleared for every profile first, so only profiles shifted in this run
            ' carry it.
            ALLG_SetzeBit(BS1prs(i).iz, 4, 0)
            ' PRS System-definierende Profile bzw. Rahmenprofile->PF berechnet werden

            iEcknr(0) = prstab(i).nr1 : iEcknr(1) = prstab(i).nr2
            For psRi = 0 To 1
                If eckentab(iEcknr(psRi)).anz > 2 Then
                    ' Both ends are checked. The first two corner entries must be profiles, and
                    ' the third must be this profile with seat "F".
                    If (eckentab(iEcknr(psRi)).zutr(1).kenn = "P") AndAlso (eckentab(iEcknr(psRi)).zutr(2).kenn = "P") AndAlso (eckentab(iEcknr(psRi)).zutr(3).nr = i) AndAlso (eckentab(iEcknr(psRi)).zutr(3).sitz = "F") Then
                        '//                     Erstes Profil ist gefunden
                        MBPF_Richtung_SonderAnpassung_Ident(i, iAnzSonder, bPf)

                        ' The chain from idps must hold exactly this profile and one partner.
                        ' Otherwise the end loop is left and no shift is made.
                        If iAnzSonder <> 2 Then Exit For

                        '// Jetzt ist von bPf(1) das andere Profil aus der Ecke zu bestimmen
                        iPfArr = bPf(2)
                        ' The neighbour is the one of the first two corner entries that is not the
                        ' partner.
                        If eckentab(iEcknr(psRi)).zutr(1).nr = iPfArr Then
                            iPfSeite = 2
                        Else
                            iPfSeite = 1
                        End If
                        iNachbar = eckentab(iEcknr(psRi)).zutr(iPfSeite).nr
                        ' The neighbour's end point is used if it joins at "A", and its start
                        ' point otherwise. This gives the point that decides the side.
                        If eckentab(iEcknr(psRi)).zutr(iPfSeite).vb = "A" Then
                            mn = prstab(iNachbar).ex : mo = prstab(iNachbar).ey
                        Else
                            mn = prstab(iNachbar).ax : mo = prstab(iNachbar).ay
                        End If

                        ''// Abzug des Mittelwertes der beiden Profile
                        ''// Mittelwertabzug auf Anfang VB jedes Profiles
                        m = (BS1prs(iPfArr).breite - BS1prs(i).breite) / 2
                        ''// Abzug Verschiebung, neue Richtungsbest. des Abzuges

                        If Vonrechtsoderlinks("P", 0, prstab(iPfArr).ax, prstab(iPfArr).ay, prstab(iPfArr).ex, prstab(iPfArr).ey, mn, mo) = 1 Then m = -m
                        ' ParallelPunkt turns the shift into x and y offsets along the profile's
                        ' direction. Both ends are moved by the same offsets, so the profile stays
                        ' parallel.
                        ParallelPunkt(Richtung(BS1prs(i).koord.ax, BS1prs(i).koord.ay, BS1prs(i).koord.ex, BS1prs(i).koord.ey, 0),
                                      BS1prs(i).koord, m, p, q, False)
                        BS1prs(i).koord.ax = BS1prs(i).koord.ax + p
                        BS1prs(i).koord.ex = BS1prs(i).koord.ex + p
                        BS1prs(i).koord.ay = BS1prs(i).koord.ay + q
                        BS1prs(i).koord.ey = BS1prs(i).koord.ey + q
                        ALLG_SetzeBit(BS1prs(i).iz, 4, 1)
                        Exit For '' Raus aus RiPf
                    End If
                End If
            Next  ' Riegel-Pfosten-Durchlauf

        Next  ' Prs-Durchlauf
        csFehlerzeile = iMerkFehlerzeile '5.12.95


    End Sub
    ''' <summary>
    ''' Collects every profile reachable from piIdx through idps pairs, in either direction, into
    ''' piPfSonder(1..piAnzSonder). The list grows while it is being walked, so partners of partners
    ''' are found too. Example: pairs (5,7) and (7,9) starting at 5 give [5, 7, 9].
    ''' </summary>
    Public Sub MBPF_Richtung_SonderAnpassung_Ident(ByVal piIdx As Short, ByRef piAnzSonder As Short, ByRef piPfSonder() As Short)


        'Profilnrn wiederholen bis nichts neues gefunden
        Dim i As Short, j As Short
        Dim iMerkFehlerzeile As Integer         '4.12.95
        iMerkFehlerzeile = csFehlerzeile '4.12.95
        csFehlerzeile = klModulID + 54

        piAnzSonder = 1
        piPfSonder(1) = piIdx

        i = 1

        Do
            For j = 1 To BSiz.idps
                If BSidps(j).pnr1 = piPfSonder(i) Then
                    MBPF_Richtung_SonderAnpassung_Ident_Hinzu(BSidps(j).pnr2, piAnzSonder, piPfSonder)

                ElseIf BSidps(j).pnr2 = piPfSonder(i) Then
                    MBPF_Richtung_SonderAnpassung_Ident_Hinzu(BSidps(j).pnr1, piAnzSonder, piPfSonder)
                End If
            Next j
            i = i + 1
        Loop Until i > piAnzSonder
        csFehlerzeile = iMerkFehlerzeile

    End Sub

    ''' <summary>
    ''' Appends a profile number to the list unless it is already there, so the walk in
    ''' MBPF_Richtung_SonderAnpassung_Ident cannot loop.
    ''' </summary>
    Public Sub MBPF_Richtung_SonderAnpassung_Ident_Hinzu(ByVal piPfNr As Short, ByRef piAnzSonder As Short, ByRef piPfSonder() As Short)


        'Profilnr aufnehmen, wenn noch nicht vorhanden
        Dim i As Short
        Dim iMerkFehlerzeile As Integer         '4.12.95
        iMerkFehlerzeile = csFehlerzeile '4.12.95
        csFehlerzeile = klModulID + 56

        For i = 1 To piAnzSonder
            If piPfSonder(i) = piPfNr Then
                csFehlerzeile = iMerkFehlerzeile
                Exit Sub
            End If
        Next i
        piAnzSonder = piAnzSonder + 1
        ' ReDim Preserve grows the caller's array through the ByRef parameter.
        ReDim Preserve piPfSonder(piAnzSonder)
        piPfSonder(piAnzSonder) = piPfNr

        csFehlerzeile = iMerkFehlerzeile

    End Sub
    ''' <summary>
    ''' Sash-outer counterpart of MBPF_AbzugGlasteilung. It starts from 0 instead of the side width
    ''' and adds no einlbr, but uses the same rebate, stulp and inlay rules. In axis mode, or when
    ''' bit 64 of the field's hz is set, it returns 0.
    ''' </summary>
    Public Function MBPF_AbzugFlgAussenteilung(ByVal piPnr As Short, ByVal piFeldNr As Short, ByVal piFeldSeite As Short) As Single

        Dim iMerkFehlerzeile As Integer         '5.12.95
        iMerkFehlerzeile = csFehlerzeile '5.12.95
        csFehlerzeile = klModulID + 58 '5.12.95


        Dim iFlaeche As Short, ba As Single
        Dim bWithFalzKZ As Boolean, bWithStulp As Boolean, bWithStulpAufgang As Boolean

        If CSaftmerk.achsmass = 0 Then
            bWithFalzKZ = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 0
            ba = 0
            If bWithFalzKZ = True Then

                If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
                    '/* Keine Flächenüberlappung nur Anpressung   */

                    If (Asc_C(BSurfelds(BS1felds(piFeldSeite).snr).kz) And 128) = 128 Then
                        '// Stulp vorhanden
                        bWithStulp = True

                    End If

                    If ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, BS1felds(piFeldSeite).snr) = 2 Then

                        bWithStulpAufgang = True
                    End If

                End If

                ' Starts again from 0. The result is therefore only the einstand terms and the
                ' inlay width.
                ba = 0
                If CSaftmerk.material.IsWoodOrWoodAluminum Then

                    '/* Holzfalz                 */
                    iFlaeche = BS1felds(piFeldSeite).iStdA '/* Einstand des Feldes x */

                    If bWithStulp = True Then
                        '/* Stulpfeld      */
                        ba = ba - STDH_EinstandStulp(piFeldSeite)

                    Else
                        ba = ba - STDH_EinstandFluegel(piFeldSeite)
                    End If
                ElseIf bWithStulp = True Then
                    '/* Pfostenriegel */
                    iFlaeche = BS1prs(piPnr).stdptr

                    ' For stulp sides the main profile is reached through the profile's standard
                    ' pointer, as in the glass deduction. Example: main width 60 and coupling
                    ' value 8 give 30 - 8 = 22.
                    If bWithStulpAufgang = True Then
                        ba = ba + SSKhp(SSKhpv(iFlaeche).iPtrHP).eBreite / 2 - SSKhpfakz(SSKhp(SSKhpv(iFlaeche).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
                    Else

                        ba = ba + SSKhp(SSKhpv(iFlaeche).iPtrHP).eBreite / 2 - STDK_EinstandFluegel(piFeldSeite, True, False, False, False)

                    End If

                Else
                    ba = ba - STDK_EinstandFluegel(piFeldSeite, False, False, False, False)
                End If

                ' The inlay width is added in every branch once the rebate flag allows deductions.
                ba = ba + MBBE_EinlegerBreite(1, BS1felds(piFeldSeite).snr, BS1fz, BS1bldfelds, BS1bldfeldsteil, False, 0, 0, 0, False)

            End If

            MBPF_AbzugFlgAussenteilung = ba
            csFehlerzeile = iMerkFehlerzeile

        Else
            MBPF_AbzugFlgAussenteilung = 0
            csFehlerzeile = iMerkFehlerzeile
        End If
    End Function


End Module
