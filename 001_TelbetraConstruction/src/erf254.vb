' Builds the frame data of a construction position. It derives the inner contour of the frame
' parts from their outer contour, clears and rebuilds the mullion and transom table, and expands
' coupling systems into single coupling pieces with net widths. MBZW_blendrahmen is the entry
' point: the letters in its entry code choose the contour step (MBZW_innen, then
' MBZW_innenkorrektur) and the member step (MBZW_Pfosteninit, then MBZW_PFdaten). MBZW_PFdaten
' gets each member's width and profile through MBZW_bestimmeLage, MBZW_PFbreiteausSTD and
' MBZW_PFprofnrausSTD, and passes systems to MBZW_evsystemauswerten, which takes its piece list
' from MBZW_evsystemdaten. The routines share global state such as csaftmerk, prstab, the SSH and
' SSK standard tables and the error counter xiFehlanz; each saves csFehlerzeile, writes its own
' code into it and restores the saved value on every exit.
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

''' <summary>
''' The module keeps no state of its own, only two constants. Every routine works on arrays and
''' counters that the caller passes ByRef, and on global tables.
''' </summary>
Public Module erf254
    Private Const klModul As Short = 6084
    ''' <summary>
    ''' klModulID is klModul times 1000. Each routine below writes this base plus an even offset
    ''' from 2 to 22 into csFehlerzeile while it runs.
    ''' </summary>
    Private Const klModulID As Integer = 6084000

#Region "Funktionen"
    ''' <summary>
    ''' Turns a member type letter into the position key used by the standard-data lookups: "P"
    ''' gives "5", "R" gives "6" and "S" gives "7". Any other text, the empty string included,
    ''' leaves the result empty, and the lookup functions turn that into position 0 through Val.
    ''' </summary>
    Function MBZW_bestimmeLage(ByRef psRi As String) As String
        '******************************************************************************************
        ' Description     : Bestimmt mit übergabe der Richtung die Lageangabe
        ' Parameters      : Rich::  P = Pfosten                      9
        '                           R = Riegel                      10
        '                           S = Segmentbogen                11
        ' Returns         : [string]
        ' Last Changed    : 20.09.00 15:37
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084002

        Dim tmpLage As String
        tmpLage = ""

        Select Case psRi
            Case "P"
                tmpLage = "5"
            Case "R"
                tmpLage = "6"
            Case "S"
                tmpLage = "7"
        End Select

        MBZW_bestimmeLage = tmpLage
        csFehlerzeile = clFehlerStelle
    End Function

    ''' <summary>
    ''' psEinstieg is tested with InStr, so one call can hold both letters; "ZP" rebuilds the
    ''' contour first and then the members. Most array parameters are recreated here with indices 0
    ''' and 1 before they are refilled, so their old contents are gone for the caller once this
    ''' returns.
    ''' </summary>
    Sub MBZW_blendrahmen(ByRef piDurchlauf As Short, ByRef psEinstieg As String, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0pfdat() As Tkopplungkoordinaten, ByRef BS0prs() As Tprs, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung, ByRef BS0bnbld() As Tbldnachbld, ByRef BS0pmbld() As Tprsmachtbld, ByRef BS0plbld() As Tprsloeschtbld)
        '******************************************************************************************
        ' Description     : Sub MBZW_blendrahmen   Angaben zum Blendrahmen
        ' Parameters      : piDurchlauf::   1.. Durchlauf
        '                                   2... Durchlauf
        '                   psEinstieg:: "Z" für Blendrahmen neu ermittlen
        '                                "P" für PF-Position ermitteln
        ' Returns         : n.a.
        ' Last Changed    : 13.12.00 20:26
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084004

        ' Holds the per-member values saved from the old BS0prs. It must be filled before BS0prs
        ' is redimensioned further down, because that ReDim discards the old entries.
        Dim PFUeb(1) As PfRiDatenUebernahme 'Pfostenriegeldaten aus alter Aufbaustruktur übernehmen, da diese bei der Neuermittlung gelöscht wird

        Dim liAnz As Short
        Dim liV As Short
        Initialize(PFUeb)


        ' Contour step: the inner contour of every frame part is computed from the outer one, then
        ' a correction pass may run.
        If InStr(psEinstieg, "Z") > 0 Then
            'Blendrahmen neu ermitteln
            'Außenkontur ist für Blendrahmenermittlung vordefiniert(auch Segmentbögen)
            'Innenkontur aus der Außenkontur ermitteln
            '*** 1. Durchlauf ***
            '                   a) Sonderfallsproduktion abfragen
            '                   b) alle festlegen
            '                       - PFO,PFF(Pfostenoffsets)=0
            '                   
            'Innenkontur

            '-------------------------
            With csaftmerk
                ' Bit &H80 of Merkmal6 is cleared first. MBZW_innen sets it when
                ' Verschiebungsschnitt reports an unchanged contour, and the test below then skips
                ' the correction pass.
                ALLG_SetzeBit(.Merkmal6, &H80, 0)
            End With

            With BS0z
                MBZW_innen(.zwbld, BS0zwbld)
            End With
            ' Once xiFehlanz is above zero the whole routine stops, so neither the correction nor
            ' the member step runs on a half-built contour.
            If xiFehlanz > 0 Then
                csFehlerzeile = clFehlerStelle
                Exit Sub
            End If

            ' The correction runs only when MBZW_innen did not flag the contour as unchanged.
            If (Asc_C(csaftmerk.Merkmal6) And &H80) = 0 Then
                ' Sonderprodukt aus systematisierter Programmierung prüfen
                With BS0z
                    MBZW_innenkorrektur(.zwbld, BS0zwbld)
                End With
                If xiFehlanz > 0 Then
                    csFehlerzeile = clFehlerStelle
                    Exit Sub
                End If
            End If


        End If

        '---------------------------------
        If BS0z.PRS > 0 Then
            'Pfosten Riegel vorhanden
            'Anzahl auf 0 setzen

            BS0z.bnbld = 0
            BS0z.pmbld = 0
            BS0z.plbld = 0

            ' With their counters zeroed, the three lists are recreated with one slot each, so
            ' nothing from the previous structure is carried over.
            ReDim BS0bnbld(1)
            Initialize(BS0bnbld)

            ReDim BS0pmbld(1)
            Initialize(BS0pmbld)

            ReDim BS0plbld(1)
            Initialize(BS0plbld)

            With BS0z
                ' MBZW_Pfosteninit still reads the old member table, before the "P" step replaces
                ' BS0prs. The remark and connection pointers of the old members are still valid at
                ' this point, so their entries can be found and flagged as deleted.
                MBZW_Pfosteninit(.PRS, BS0prs, BS0averb, BS0akverb, BS0iverb)
            End With
        End If

        '###  Blendrahmenpositionen (Kopplungsstückposition ermitteln)
        If InStr(psEinstieg, "P") > 0 Then
            ' Member step. The coupling counter and arrays, and the member coupling counters pfu,
            ' pft and pfd with their arrays, are all reset. MBZW_PFdaten appends to them through
            ' MBZW_evsystemauswerten, which starts counting from the values it is given.
            BS0kz = New Tkpzaehler
            ReDim BS0koppueb(1)
            Initialize(BS0koppueb)
            ReDim BS0koppteil(1)
            Initialize(BS0koppteil)
            ReDim BS0koppkoord(1)
            Initialize(BS0koppkoord)
            Dim tKoppFeld() As Tkopplungfeld
            ReDim tKoppFeld(1) : Initialize(tKoppFeld)
            Dim tKopp As Tkopplungkopie()
            ReDim tKopp(1) : Initialize(tKopp)

            BS0z.pfu = 0
            BS0z.pft = 0
            BS0z.pfd = 0
            ReDim BS0pfueb(1)
            Initialize(BS0pfueb)
            ReDim BS0pfteil(1)
            Initialize(BS0pfteil)
            ReDim BS0pfdat(1)
            Initialize(BS0pfdat)

            ' anzprs is the member count of the new structure in prstab. With zero members the
            ' Else branch just empties the member tables.
            If anzprs > 0 Then
                'Es gibt Ri/Pf
                'Jetzt Pf/Ri-Daten aus alter Aufbaustruktur in Array übernehmen

                ReDim PFUeb(anzprs)
                Initialize(PFUeb)
                ' Every member first gets view indices 1 and 2. These defaults stay when the old
                ' table cannot be matched by index.
                For liAnz = 1 To anzprs
                    PFUeb(liAnz).yIdxFaKz(1) = 1
                    PFUeb(liAnz).yIdxFaKz(2) = 2
                Next

                'WARUM DOPPELTE NACHARBEITUNG ??????????????
                If anzprs = BS0z.PRS Then
                    ' Old values are copied only when the old and new member counts agree, because
                    ' members are then matched by position in the table. Otherwise every member
                    ' keeps the defaults set above.
                    For liAnz = 1 To BS0z.PRS
                        For liV = 1 To 2 'Anzahl der Ansichten (jetzt (3.3.98) immer rechts und links 1=L 2=R)
                            PFUeb(liAnz).yIdxFaKz(liV) = BS0prs(liAnz).yIdxFaKz(liV)
                            PFUeb(liAnz).bAnlNurFib(liV) = BS0prs(liAnz).bAnlNurFib(liV)
                        Next liV

                        ' Bit 32 of kz is the flag MBZW_PFdaten sets on segment arcs. Only for
                        ' those is the old standard pointer kept, and MBZW_PFdaten reads it back
                        ' as the arc's profile.
                        If (Asc_C(BS0prs(liAnz).kz) And 32) > 0 Then
                            'Profilnummer aus Feldzuar vorhanden (Anlage KOMP)!
                            PFUeb(liAnz).iStdPtr = BS0prs(liAnz).stdptr
                        End If
                    Next liAnz
                End If

                'Werte aus alter Aufbaustruktur müssen nach der PF/Ri-Ermittlung in die neue Aufbaustruktur übertragen werden
                'Array muss zu diesem Zweck dynamisch angelegt werden (Index= 1 bis nach Ermittlung BS0z.PRA)

                'Default auf anzprs setzen, da Radien vorher auf Verdacht aufgenommen wurden, können sich keine berühren
                BS0z.PRS = anzprs
                ' From here on the old member table is gone. It is resized to anzprs entries and
                ' cleared, so everything still needed from it must already be in PFUeb.
                ReDim BS0prs(BS0z.PRS)
                Initialize(BS0prs)

                'Jetzt werden die Pfosten und Riegel für die Rahmenteile ermittelt
                MBZW_PFdaten(piDurchlauf, PFUeb, BS0z, BS0pfueb, BS0pfteil, BS0pfdat, BS0prs, BS0kz, BS0koppueb, BS0koppteil, BS0koppkoord, BS0zwbld, BS0bldupd)
                If xiFehlanz > 0 Then
                    csFehlerzeile = clFehlerStelle
                    Exit Sub
                End If

            Else                                                'keine Pf/Ri
                'Anzahl auf 0 setzen
                BS0z.PRS = 0
                ' Without members the special-case list is emptied here as well, because
                ' MBZW_PFdaten, which would rebuild it, is not called.
                ReDim BS0prs(1) : Initialize(BS0prs)
                BSzsondprs = 0
                ReDim BSsondprs(1) : Initialize(BSsondprs)
            End If

        End If
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Appends one overview entry to ptKoppUeb for member piPnr and one part entry per piece to
    ''' ptKoppTeil. piKpu and piKpt are running counters owned by the caller. Both arrays grow with
    ''' ReDim Preserve, so the entries of earlier calls keep their indices. The overview records
    ''' where this member's parts start (tptr), how many there are (anzt), the system pointer as
    ''' resolved by MBZW_evsystemdaten (sptr), the summed net width and the two edge margins.
    ''' </summary>
    Sub MBZW_evsystemauswerten(ByRef psKz As String, ByRef piPnr As Short, ByRef piDurchlauf As Short, ByRef piSysPtr As Short, ByVal psEvSystem As String, ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate, ByRef piKpu As Short, ByRef piKpt As Short, ByRef ptKoppUeb() As Tkopplungueberblick, ByRef ptKoppTeil() As Tkopplungteil)
        '******************************************************************************************
        ' Description     : Kopplungsstücke des Systems auswerten und in die Kopplungsarrays übernehmen
        ' Returns         : n.a.
        ' Last Changed    : 14.01.01 18:59
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084006

        Dim i As Short
        Dim ptHilfKopp(20) As hilfkopp
        Dim clAnzHilf As Short
        Dim clBreite As Single
        Dim clLage As Boolean

        Initialize(ptHilfKopp)

        ' In pass 1 for wood or wood-aluminium the piece thicknesses are carried into the parts.
        ' The same flag makes MBZW_evsystemdaten read the SSH tables instead of the SSK tables.
        If piDurchlauf = 1 And csaftmerk.material.IsWoodOrWoodAluminum Then
            clLage = True
        End If

        'zentrale Übernahme der ermittelten Breite des Systems können
        'dazu die Koppelstellen und Kopplungsstücke der Position mit der Breite abgeglichen werden,
        'dazu können die Koppelteile anschließend umgeworfen werden


        piKpu = piKpu + 1
        ReDim Preserve ptKoppUeb(piKpu)
        Initialize(ptKoppUeb)

        ptKoppUeb(piKpu).pnr = piPnr
        ' tptr points at the slot the first piece of this system will take in ptKoppTeil, one past
        ' the current end.
        ptKoppUeb(piKpu).tptr = piKpt + 1

        'Kopplungsstückarray aufbauen und solange Kopplungsstück belegen bis -999 ...

        MBZW_evsystemdaten(psKz, piPnr, clLage, piSysPtr, psEvSystem, clAnzHilf, ptHilfKopp, BS0zrahmupd, BS0bldupd)
        ptKoppUeb(piKpu).anzt = clAnzHilf
        ptKoppUeb(piKpu).sptr = piSysPtr
        ' Each piece becomes a part entry with its running number inside the system, its member
        ' number, and the values MBZW_evsystemdaten collected.
        For i = 1 To ptKoppUeb(piKpu).anzt
            piKpt = piKpt + 1
            ReDim Preserve ptKoppTeil(piKpt)
            Initialize(ptKoppTeil)

            ptKoppTeil(piKpt).lfdnr = i
            ptKoppTeil(piKpt).iPnr = piPnr
            ptKoppTeil(piKpt).stdptr = ptHilfKopp(i).qptr
            ' Thickness is copied only in the wood first pass (clLage). Otherwise the part keeps
            ' the value it was initialised with.
            If clLage Then
                ptKoppTeil(piKpt).eDicke = ptHilfKopp(i).eDicke
            End If
            ptKoppTeil(piKpt).iChange = ptHilfKopp(i).iChange
            ptKoppTeil(piKpt).eSoAlu = ptHilfKopp(i).eEinstAlu
            ptKoppTeil(piKpt).eckptr(1) = ptHilfKopp(i).eckptr1 'Zeichen nach String konvertieren
            ptKoppTeil(piKpt).eckptr(2) = ptHilfKopp(i).eckptr2 'Zeichen nach String konvertieren

            ptKoppTeil(piKpt).breite = ptHilfKopp(i).breite
            ptKoppTeil(piKpt).tptr = ptHilfKopp(i).tptr
            ptKoppTeil(piKpt).iLieferArt = ptHilfKopp(i).iLieferArt

            ptKoppTeil(piKpt).eKoppl = ptHilfKopp(i).ekopp1
            ptKoppTeil(piKpt).ekoppr = ptHilfKopp(i).ekopp2

            ' The net width takes half of the shared allowance off each joint: the right allowance
            ' of the left piece plus the left allowance of the right piece. Example: widths 50,
            ' 20, 50 with allowances (0,0), (4,4), (0,0) give 50-(0+4)/2=48, 20-(0+4)/2-(4+0)/2=16
            ' and 50-(4+0)/2=48, which sum to 112.
            Select Case i
                Case 1     'Erstes Kopplungsstück
                    clBreite = ptHilfKopp(i).breite - (ptHilfKopp(i).ekopp2 + ptHilfKopp(i + 1).ekopp1) / 2
                Case ptKoppUeb(piKpu).anzt 'letztes Kopplungsstück
                    clBreite = ptHilfKopp(i).breite - (ptHilfKopp(i - 1).ekopp2 + ptHilfKopp(i).ekopp1) / 2
                Case Else            'mittleres Kopplungsstück
                    clBreite = ptHilfKopp(i).breite - (ptHilfKopp(i - 1).ekopp2 + ptHilfKopp(i).ekopp1) / 2 - (ptHilfKopp(i).ekopp2 + ptHilfKopp(i + 1).ekopp1) / 2
            End Select
            ptKoppTeil(piKpt).eAnsBreite = clBreite
            ptKoppUeb(piKpu).breite = ptKoppUeb(piKpu).breite + clBreite

            ' With more than two pieces, a net width under 0.5 records an error through
            ' ALLG_FEHL_aufnehmen. The loop still goes on and stores the value.
            If clAnzHilf > 2 And clBreite < 0.5 Then
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 224, False)
            End If

        Next i

        ' A system without pieces leaves an overview entry with no parts. The margins are skipped
        ' because there is no first or last part to read.
        If ptKoppUeb(piKpu).anzt = 0 Then
            csFehlerzeile = clFehlerStelle
            Exit Sub
        End If

        ' The margins are half the summed net width minus the gross width of the first part (dmml)
        ' and of the last part (dmmr). With the example above, 112/2 - 50 gives 6 on each side.
        ptKoppUeb(piKpu).dmml = ptKoppUeb(piKpu).breite / 2 - ptKoppTeil(ptKoppUeb(piKpu).tptr).breite
        ptKoppUeb(piKpu).dmmr = ptKoppUeb(piKpu).breite / 2 - ptKoppTeil(ptKoppUeb(piKpu).tptr + ptKoppUeb(piKpu).anzt - 1).breite

        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Fills ptHilfKopp(1..piAnzHilf) with the pieces of one system: profile pointer, delivery
    ''' type, width, thickness, remark pointer, and the allowances ekopp1 (left) and ekopp2 (right)
    ''' that MBZW_evsystemauswerten subtracts. pbHolz selects the SSH or the SSK tables. Each
    ''' piece's values pass through Rahmenaenderungensuchen with the BS0bldupd records before they
    ''' are copied, so any value it changes replaces the table value.
    ''' </summary>
    Sub MBZW_evsystemdaten(ByRef psKz As String, ByRef piPnr As Short, ByRef pbHolz As Boolean, ByRef piSysPtr As Short, ByVal psEvSystem As String, ByRef piAnzHilf As Short, ByRef ptHilfKopp() As hilfkopp, ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate)
        '******************************************************************************************
        ' Description     : Kopplungsstückdaten 
        ' Parameters      : piSysPtr->EvSystem bei Eckpfosten, sonst ermitteln
        ' Returns         : n.a.
        ' Last Changed    : 03.10.00 14:52
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084008

        Dim i As Short
        Dim SuchString As String = String.Empty
        Dim clDiv As Single
        Dim blGespiegelt As Boolean

        SuchString = Trim(psEvSystem)


        ' This applies only in a mirrored position. Corner posts (kode 1 or 5) always count as
        ' mirrored. Special-case posts (kode 7) count as mirrored when their axis is at least as
        ' steep as it is wide, e.g. (0,0) to (10,30) gives |30/10| = 3. Every other member stays
        ' unmirrored.
        If gtSchalter.bGespiegeltePosition Then
            Select Case prstab(piPnr).kode
                Case 1, 5 'EckPfosten:
                    blGespiegelt = True
                    GoTo NotGespiegelt
                Case 7 'Sonderfallpfosten
                Case Else
                    GoTo NotGespiegelt
            End Select

            If Math.Abs((prstab(piPnr).ay - prstab(piPnr).ey) / (prstab(piPnr).ax - prstab(piPnr).ex)) >= 1 Then
                blGespiegelt = True
            End If
        End If
NotGespiegelt:

        If pbHolz Then
            'Holzsystem
            If piSysPtr = 0 Then
                ' The wood system is searched by name only when no pointer was given. Both sides
                ' are trimmed, and the first match wins.
                For i = 1 To SSHz.evsys
                    If Trim(SSHevsys(i).bez.ToString) = SuchString Then
                        piSysPtr = i
                        Exit For
                    End If
                Next i
            End If

            If piSysPtr > 0 Then
                ' A mirrored member uses the table entry right after the found one. The moved
                ' pointer goes back to the caller through ByRef.
                If blGespiegelt Then
                    'Evsystempointer auf liegendes/stehendes System umsetzen (Keine Mischsysteme)
                    piSysPtr = piSysPtr + 1
                End If
            End If

            piAnzHilf = SSHevsys(piSysPtr).anzq
            For i = 1 To piAnzHilf
                ' Each piece gets a fresh update record, so nothing from the previous piece
                ' reaches Rahmenaenderungensuchen.
                Dim BldUpdate As New Datenausbldupdate
                With BldUpdate
                    .ptr(1) = SSHevsys(piSysPtr).stk(i).qptr
                    If psKz = "K" Then
                        .ptr(2) = csaftmerk.iLieferArt(1) ' Für Tischerabschnitt mit XRef ist Lieferart vom OB aufzunehmen
                    End If
                    .ptr(5) = 0
                    .breite = SSHevsys(piSysPtr).stk(i).breite
                    ' The first and last piece read their thickness from SSHbldq, the inner pieces
                    ' from SSHevq. The same split is used again below when the update supplies no
                    ' thickness.
                    If i = 1 OrElse i = piAnzHilf Then   'Eckpfosten
                        .eDicke = SSHbldq(.ptr(1)).eDicke(1)
                    Else            'Sonst Dicke von Radienprofil übernehmen
                        .eDicke = SSHevq(.ptr(1)).eDicke(1)
                    End If

                    ' Inner pieces, and every piece of a member system ("T"), are looked up by
                    ' member number with the piece number passed as Chr(i). The end pieces of a
                    ' coupling ("K") are looked up only when gbKopplungUanHanpassen is off and the
                    ' frame type is 4 or the material is wood-aluminium. They then use key "B"
                    ' with the member number plus 1000 for the first end and plus 2000 for the
                    ' last, which keeps the two ends apart in BS0bldupd.
                    If psKz = "T" OrElse (Not i = 1 And Not i = piAnzHilf) Then
                        Rahmenaenderungensuchen(BldUpdate, 3, 2087, -1, psKz, piPnr, Chr(i), " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                    Else
                        'Bei Riegel- bzw. Stulpproduktion Barcodeinhalt ändern, vgl. auch Bestandsbildung in KOMP-Modus
                        If Not gbKopplungUanHanpassen Then
                            If csaftmerk.bldr = 4 OrElse csaftmerk.material.IsWoodAluminum Then
                                If i = 1 Then
                                    Rahmenaenderungensuchen(BldUpdate, 1, 2083, -1, "B", 1000 + piPnr, " ", " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                                Else
                                    Rahmenaenderungensuchen(BldUpdate, 1, 2083, -1, "B", 2000 + piPnr, " ", " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                                End If
                            End If
                        End If
                    End If

                    ptHilfKopp(i).qptr = .ptr(1)
                    ptHilfKopp(i).iLieferArt = .ptr(2)
                    ptHilfKopp(i).breite = .breite
                    ' If the update supplied no thickness, it is read again for the pointer after
                    ' the update, which may differ from the one set before the call.
                    If .bUpdateDicke Then
                        ptHilfKopp(i).eDicke = .eDicke
                    Else

                        If i = 1 OrElse i = piAnzHilf Then
                            ptHilfKopp(i).eDicke = SSHbldq(ptHilfKopp(i).qptr).eDicke(1)
                        Else
                            ptHilfKopp(i).eDicke = SSHevq(ptHilfKopp(i).qptr).eDicke(1)
                        End If

                    End If

                    ptHilfKopp(i).tptr = .ptr(5)
                    If ptHilfKopp(i).tptr > 0 Then
                        BSbemerkung(ptHilfKopp(i).tptr).kz = String.Empty ' game rausnehmen, da sonst komm oben eingesetzt wird
                    End If
                    ' Allowances come from SSHevp through the piece's left and right pointers. A
                    ' zero pointer means no allowance on that side.
                    If SSHevsys(piSysPtr).stk(i).lptr > 0 Then
                        ptHilfKopp(i).ekopp1 = SSHevp(SSHevsys(piSysPtr).stk(i).lptr).eKoppl
                    Else
                        ptHilfKopp(i).ekopp1 = 0
                    End If

                    If SSHevsys(piSysPtr).stk(i).rptr > 0 Then
                        ptHilfKopp(i).ekopp2 = SSHevp(SSHevsys(piSysPtr).stk(i).rptr).eKoppl
                    Else
                        ptHilfKopp(i).ekopp2 = 0
                    End If


                End With
            Next i

        Else
            'Metallsystem
            If piSysPtr = 0 Then
                ' The metal system is searched by name only when no pointer was given. Here only
                ' the search text is trimmed, not the table name.
                For i = 1 To SSKz.iEvsys
                    If SSKevsys(i).sKbez = SuchString Then
                        piSysPtr = i
                        Exit For
                    End If
                Next i
            End If

            If piSysPtr > 0 Then
                If blGespiegelt Then
                    'Evsystempointer auf liegendes/stehendes System umsetzen (Keine Mischsysteme)
                    piSysPtr = piSysPtr + 1
                End If
            End If

            ' The piece count of the metal system sets how many ptHilfKopp entries are filled.
            piAnzHilf = SSKevsys(piSysPtr).iAnz
            For i = 1 To piAnzHilf
                Dim BldUpdate As New Datenausbldupdate
                With BldUpdate
                    .ptr(1) = SSKevsys(piSysPtr).tStk(i).iStdPtr
                    If psKz = "K" Then
                        .ptr(2) = csaftmerk.iLieferArt(1) ' Für Tischerabschnitt mit XRef ist Lieferart vom OB aufzunehmen
                    End If

                    ' The two corner pointers of the piece travel in ptr(3) and ptr(4) through the
                    ' update and are stored as characters afterwards.
                    .ptr(3) = SSKevsys(piSysPtr).tStk(i).yEckPtr(1)
                    .ptr(4) = SSKevsys(piSysPtr).tStk(i).yEckPtr(2)

                    ' In a mirrored position, members not treated as mirrored above have ptr(3)
                    ' and ptr(4) exchanged before the update.
                    If gtSchalter.bGespiegeltePosition Then
                        If Not blGespiegelt Then
                            Swap(.ptr(3), .ptr(4))
                        End If
                    End If

                    ' The width is read through SSKhpv into SSKhp. A piece without a profile
                    ' pointer has width 0.
                    If SSKevsys(piSysPtr).tStk(i).iStdPtr > 0 Then
                        .breite = SSKhp(SSKhpv(SSKevsys(piSysPtr).tStk(i).iStdPtr).iPtrHP).eBreite
                    Else
                        .breite = 0
                    End If

                    ' Bit 128 is cleared before the update, so afterwards it shows only what
                    ' Rahmenaenderungensuchen set. The bit then moves into bit 1 of the piece's
                    ' iChange together with the first insertion value.
                    .iChange = .iChange And Not 128
                    If psKz = "T" OrElse (Not i = 1 AndAlso Not i = piAnzHilf) Then
                        Rahmenaenderungensuchen(BldUpdate, 3, 16447, -1, psKz, piPnr, Chr(i), " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                        If (.iChange And 128) > 0 Then
                            ptHilfKopp(i).iChange = ptHilfKopp(i).iChange Or 1
                            ptHilfKopp(i).eEinstAlu = .eEinstAlu(0)
                        End If

                    Else
                        'Bei Riegel- bzw. Stulpproduktion Barcodeinhalt ändern, vgl. auch Bestandsbildung in KOMP-Modus
                        If Not gbKopplungUanHanpassen Then
                            If csaftmerk.bldr = 4 OrElse csaftmerk.material.IsWoodAluminum Then
                                If i = 1 Then
                                    Rahmenaenderungensuchen(BldUpdate, 1, &H3B, -1, "B", 1000 + piPnr, " ", " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                                Else
                                    Rahmenaenderungensuchen(BldUpdate, 1, &H3B, -1, "B", 2000 + piPnr, " ", " ", 0, BS0zrahmupd, BS0bldupd, False, False)
                                End If
                            End If
                        End If
                    End If

                    ptHilfKopp(i).breite = .breite
                    ptHilfKopp(i).qptr = .ptr(1)
                    ptHilfKopp(i).iLieferArt = .ptr(2)
                    ' The corner pointers are stored as characters through Chr.
                    ' MBZW_evsystemauswerten passes them on unchanged into eckptr.
                    ptHilfKopp(i).eckptr1 = Chr(.ptr(3))
                    ptHilfKopp(i).eckptr2 = Chr(.ptr(4))
                    ptHilfKopp(i).tptr = .ptr(5)
                    If ptHilfKopp(i).tptr > 0 Then
                        BSbemerkung(ptHilfKopp(i).tptr).kz = String.Empty ' game rausnehmen, da sonst komm oben eingesetzt wird
                    End If
                    ' clDiv is the coupling allowance of the piece's profile, taken through its
                    ' second rebate entry. A piece without a profile contributes 0.
                    If Not ptHilfKopp(i).qptr > 0 Then
                        clDiv = 0
                    Else
                        clDiv = SSKhpfakz(SSKhp(SSKhpv(ptHilfKopp(i).qptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
                    End If

                    ' With a corner profile at index k, both end pieces get no allowance, piece k
                    ' gets it on both sides, pieces before k on the left only and pieces after k
                    ' on the right only. Example with 5 pieces and k=3: (0,0), (d,0), (d,d),
                    ' (0,d), (0,0), so each of the four joints carries exactly one d.
                    If SSKevsys(piSysPtr).iEckProfil > 0 Then

                        Select Case i
                            Case 1, piAnzHilf
                                ptHilfKopp(i).ekopp1 = 0
                                ptHilfKopp(i).ekopp2 = 0
                            Case SSKevsys(piSysPtr).iEckProfil
                                ptHilfKopp(i).ekopp1 = clDiv
                                ptHilfKopp(i).ekopp2 = clDiv

                            Case 2 To (SSKevsys(piSysPtr).iEckProfil - 1)
                                ptHilfKopp(i).ekopp1 = clDiv
                                ptHilfKopp(i).ekopp2 = 0

                            Case ((SSKevsys(piSysPtr).iEckProfil) + 1) To (piAnzHilf - 1)
                                ptHilfKopp(i).ekopp1 = 0
                                ptHilfKopp(i).ekopp2 = clDiv

                        End Select

                    Else


                        ' Without a corner profile, piece 1 has none, piece 2 has both sides,
                        ' later inner pieces have the right side and the last piece has none. With
                        ' two pieces the last one takes the left side instead. Example with 4
                        ' pieces: (0,0), (d,d), (0,d), (0,0), one d per joint; with 2 pieces:
                        ' (0,0), (d,0).
                        Select Case i
                            Case 1
                                ptHilfKopp(i).ekopp1 = 0
                                ptHilfKopp(i).ekopp2 = 0

                            Case 2 To (piAnzHilf - 1)
                                If i = 2 Then
                                    ptHilfKopp(i).ekopp1 = clDiv
                                    ptHilfKopp(i).ekopp2 = clDiv
                                Else
                                    ptHilfKopp(i).ekopp1 = 0
                                    ptHilfKopp(i).ekopp2 = clDiv
                                End If


                            Case piAnzHilf
                                If piAnzHilf = 2 Then
                                    ptHilfKopp(i).ekopp1 = clDiv
                                Else
                                    ptHilfKopp(i).ekopp1 = 0
                                End If
                                ptHilfKopp(i).ekopp2 = 0
                        End Select
                    End If
                End With
            Next i
        End If
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Walks the frame parts that do not have kz bit 2. For each one, Verschiebungsschnitt
    ''' intersects the part with its successor, and the returned point or points become the end of
    ''' the part's inner edge and the start of the successor's inner edge. The outcome code decides
    ''' which points are used and whether connection pointers and kz flags are set. A single part
    ''' has no corner to cut and is left alone.
    ''' </summary>
    Sub MBZW_innen(ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Tzwblendrahmen)
        '******************************************************************************************
        ' Description     : Sub MBZW_innen bestimmt mit der alten Außenkontur die Innenkontur
        ' Parameters      : BS0zzwbld:: Anzahl Blendrahmenteile
        ' Returns         : n.a.
        ' Last Changed    : 08.10.98 13:34
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084010

        Dim i As Short
        Dim nexti As Short
        Dim nexti2 As Short
        Dim vorheri As Short
        Dim lastschnitt As Short
        Dim richtung As Short
        Dim knr(2) As Short
        Dim lax(3) As Single
        Dim lay(3) As Single
        Dim pkz As String = String.Empty

        If BS0zzwbld = 1 Then
            csFehlerzeile = clFehlerStelle
            Exit Sub
        End If

        For i = 1 To BS0zzwbld
            If (Asc_C(BS0zwbld(i).kz) And 2) <> 2 Then
                'Nächste Schnittbehandlung für Außenkante
                nexti = Nachfolgerzwbld(i, 2, BS0zwbld)
                ' If either part is a sector (kz bit 32), the cut is requested with type " " and
                ' no part index; otherwise with "B" and the current part's index.
                If ((Asc_C(BS0zwbld(i).kz) And 32) = 32) Or ((Asc_C(BS0zwbld(nexti).kz) And 32) = 32) Then
                    '32 --> Profiltyp "S" --> Sektor
                    pkz = " "
                    nexti2 = 0
                Else
                    'Vorhergehendes Teil ermittlen und Schnittbehandlungung Innenkante
                    pkz = "B"
                    nexti2 = i
                End If
                'Schnittbehandlung Aussenkante
                lastschnitt = Verschiebungsschnitt(pkz, BS0zwbld(i).typ, BS0zwbld(i).kurs, BS0zwbld(i).aussen, BS0zwbld(i).ptr, BS0zwbld(i).breite, BS0zwbld(nexti).typ, BS0zwbld(nexti).kurs, BS0zwbld(nexti).aussen, BS0zwbld(nexti).ptr, BS0zwbld(nexti).breite, nexti2, lax, lay, richtung, knr)

                ' Points are rounded to three decimals. The second and third points are read only
                ' for outcome codes above 1.
                lax(1) = (ALLG_Runden(lax(1), 3))
                lay(1) = (ALLG_Runden(lay(1), 3))
                If lastschnitt > 1 Then
                    lax(2) = (ALLG_Runden(lax(2), 3))
                    lay(2) = (ALLG_Runden(lay(2), 3))
                    lax(3) = (ALLG_Runden(lax(3), 3))
                    lay(3) = (ALLG_Runden(lay(3), 3))
                End If
                Select Case lastschnitt
                    ' Code 0 means the contour is unchanged. The &H80 bit in Merkmal6 is set for
                    ' MBZW_blendrahmen, and the routine stops at once, so the remaining parts are
                    ' not processed.
                    Case 0
                        'Kontur unverändert 
                        With csaftmerk
                            ALLG_SetzeBit(.Merkmal6, &H80, 1)
                        End With
                        csFehlerzeile = clFehlerStelle
                        Exit Sub
                    ' Code 1: one shared point ends the part's inner edge and starts the
                    ' successor's.
                    Case 1
                        'Vor. Element gerade
                        BS0zwbld(i).innen.ex = lax(1)
                        BS0zwbld(i).innen.ey = lay(1)
                        BS0zwbld(nexti).innen.ax = lax(1)
                        BS0zwbld(nexti).innen.ay = lay(1)
                    ' Codes 2 and 5: the inner edges end and start at two different points. With a
                    ' positive direction value both parts get the connecting element numbers from
                    ' knr. Code 5 also flags &H80 on the part and &H40 on its successor.
                    Case 2, 5
                        'Geradenverschiebung
                        BS0zwbld(i).innen.ex = lax(1)
                        BS0zwbld(i).innen.ey = lay(1)
                        BS0zwbld(nexti).innen.ax = lax(2)
                        BS0zwbld(nexti).innen.ay = lay(2)
                        If richtung > 0 Then
                            BS0zwbld(i).vptr2 = knr(1)
                            BS0zwbld(nexti).vptr1 = knr(2)
                        End If
                        If lastschnitt = 5 Then
                            ALLG_SetzeBit(BS0zwbld(i).kz, &H80, 1)
                            ALLG_SetzeBit(BS0zwbld(nexti).kz, &H40, 1)
                        End If
                    ' Code 3: the part ends at the first point and the successor starts at the
                    ' third. The second point is not written.
                    Case 3
                        'Geradenverschneidung
                        BS0zwbld(i).innen.ex = lax(1)
                        BS0zwbld(i).innen.ey = lay(1)
                        BS0zwbld(nexti).innen.ax = lax(3)
                        BS0zwbld(nexti).innen.ay = lay(3)
                        If richtung > 0 Then
                            BS0zwbld(i).vptr2 = knr(1)
                            BS0zwbld(nexti).vptr1 = knr(2)
                        End If
                    Case 4
                        'Verschneidung mit Radius
                        If pkz = "V" Then
                            ALLG_SetzeBit(BS0zwbld(i).kz, &H10, 1)
                            BS0zwbld(i).vptr2 = knr(1)
                            BS0zwbld(nexti).vptr1 = knr(1)
                            BS0zwbld(nexti).innen.ax = lax(2)
                            BS0zwbld(nexti).innen.ay = lay(2)
                            vorheri = i - 1
                            If i = 1 Then
                                vorheri = BS0zzwbld
                            End If
                            BS0zwbld(vorheri).vptr2 = knr(1)

                        Else
                            'Lage Nachfolger (nexti) vor Lage Vorg (i)
                            ALLG_SetzeBit(BS0zwbld(nexti).kz, &H10, 1)
                            ' Code 4 with a radius between the parts: the successor is flagged
                            ' &H10, and element number knr(1) is linked into the part's end, the
                            ' successor's start and the start of the part after the successor,
                            ' wrapping from the last part to part 1. Only the current part's inner
                            ' end point is written.
                            BS0zwbld(nexti).vptr1 = knr(1)
                            BS0zwbld(i).vptr2 = knr(1)
                            BS0zwbld(i).innen.ex = lax(1)
                            BS0zwbld(i).innen.ey = lay(1)
                            nexti2 = nexti + 1
                            If nexti = BS0zzwbld Then
                                nexti2 = 1
                            End If
                            BS0zwbld(nexti2).vptr1 = knr(1)
                        End If
                End Select
            End If
        Next i
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Repeats full scans until one finds nothing to change. A part without kz bits 1 and &amp;H10
    ''' for which Richtungumgekehrt returns True on its outer and inner edge (tolerance 1.0) is
    ''' bridged: its predecessor is intersected directly with its successor. Parts flagged &amp;H10
    ''' by MBZW_innen are never tested here.
    ''' </summary>
    Sub MBZW_innenkorrektur(ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Tzwblendrahmen)
        '******************************************************************************************
        ' Description     : sub MBZW_innenkorrektur prüfen, ob kleine ungewollte Radien
        '                   vorhanden sind dann diese durch Geradensch,itt ersetzen
        ' Parameters      : BS0zzwbld::   Anzahl der Blendrahmenteile
        ' Returns         : n.a.
        ' Last Changed    : 12.11.98 13:37
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084012

        Dim i As Short
        Dim knr(2) As Short
        Dim pruefid As Boolean
        Dim lastschnitt As Short
        Dim richtung As Short
        Dim nexti As Short
        Dim vorgi As Short
        Dim lax(3) As Single
        Dim lay(3) As Single

        If BS0zzwbld = 1 Then
            csFehlerzeile = clFehlerStelle
            Exit Sub
        End If
        Do
            pruefid = True
            For i = 1 To BS0zzwbld
                If (Asc_C(BS0zwbld(i).kz) And &H11S) = 0 Then
                    If Richtungumgekehrt(BS0zwbld(i).aussen, BS0zwbld(i).innen, 1.0F) Then
                        pruefid = False
                        ' Bit 1 marks the part as bridged and also keeps later scans from testing
                        ' it again. Each restart therefore uses up one part, and the loop ends
                        ' after at most as many restarts as there are parts.
                        ALLG_SetzeBit(BS0zwbld(i).kz, 1, 1)

                        nexti = Nachfolgerzwbld(i, 1, BS0zwbld)
                        vorgi = Vorgaengerzwbld(i, 1, BS0zwbld)
                        lastschnitt = Verschiebungsschnitt(" ", BS0zwbld(vorgi).typ, BS0zwbld(vorgi).kurs, BS0zwbld(vorgi).aussen, BS0zwbld(vorgi).ptr, BS0zwbld(vorgi).breite, BS0zwbld(nexti).typ, BS0zwbld(nexti).kurs, BS0zwbld(nexti).aussen, BS0zwbld(nexti).ptr, BS0zwbld(nexti).breite, 0, lax, lay, richtung, knr)
                        ' Only a single common point is accepted. The bridged part's connection
                        ' pointers, where set, move onto its predecessor's end and its successor's
                        ' start.
                        If lastschnitt = 1 Then
                            BS0zwbld(vorgi).innen.ex = lax(1)
                            BS0zwbld(vorgi).innen.ey = lay(1)
                            BS0zwbld(nexti).innen.ax = lax(1)
                            BS0zwbld(nexti).innen.ay = lay(1)
                            If BS0zwbld(i).vptr1 > 0 Then
                                BS0zwbld(vorgi).vptr2 = BS0zwbld(i).vptr1
                            End If
                            If BS0zwbld(i).vptr2 > 0 Then
                                BS0zwbld(nexti).vptr1 = BS0zwbld(i).vptr2
                            End If
                            ' The scan restarts from part 1 because the neighbours' inner edges
                            ' have just changed.
                            Exit For
                        Else
                            ' Any other outcome records an error through ALLG_FEHL_aufnehmen and
                            ' leaves the correction at once.
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 209, False)
                            csFehlerzeile = clFehlerStelle
                            Exit Sub
                        End If
                    End If
                End If
            Next i
        Loop Until pruefid
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Returns the member width for position key psLage. In pass 1 for wood or wood-aluminium it
    ''' comes straight from SSHblds of the current system. Otherwise it comes from the first
    ''' SSKrsysp entry in the current system's range with matching position and yWas 0, read through
    ''' SSKhpv and SSKhp. No match, or a match with a zero pointer, gives 0. Example: "6" gives
    ''' position 6.
    ''' </summary>
    Function MBZW_PFbreiteausSTD(ByRef piDurchlauf As Short, ByRef psLage As String) As Single
        '******************************************************************************************
        ' Description     : Function MBZW_PFbreiteausSTD  Pf/Ri-Breite aus Standarddaten ermitteln
        '                                            1. Durchlauf: Materialdaten werden noch aus der Standarddatenbank
        '                                                          übernommen
        '                                            2. Durchlauf: Materialdaten stehen schon in der Bloksystemdatenbank
        ' Parameters      :   piDUrchlauf;:    1=1.Durchlauf
        ' Returns         : [single]
        ' Last Changed    : 08.10.98 13:34
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084014

        MBZW_PFbreiteausSTD = 0

        Dim lage As Short 'ohne *fix
        Dim i As Short
        ' Val turns the key text into the numeric position; text that is not a number gives 0.
        lage = Val(psLage)

        If ((piDurchlauf = 1) And (csaftmerk.material.IsWoodOrWoodAluminum = True)) Then
            MBZW_PFbreiteausSTD = SSHblds(SSHz.iIdxRsys).breite(lage)
        Else
            ' Only the range iProfV..iProfB of the current system is searched, and the first hit
            ' ends the search whether or not it has a pointer.
            For i = SSKrsysv(SSKz.iIdxRsys).iProfV To SSKrsysv(SSKz.iIdxRsys).iProfB
                If SSKrsysp(i).yLage = lage And SSKrsysp(i).yWas = 0 Then
                    ' Eintrag für Breite durch Selektion iWas ist 0 beim 1. Verbinder abgesichert
                    If SSKrsysp(i).iStdPtr > 0 Then MBZW_PFbreiteausSTD = SSKhp(SSKhpv(SSKrsysp(i).iStdPtr).iPtrHP).eBreite
                    csFehlerzeile = clFehlerStelle
                    Exit Function
                End If
            Next i
        End If

        csFehlerzeile = clFehlerStelle
    End Function

    ''' <summary>
    ''' Rebuilds BS0prs from prstab, one entry per member (anzprs). Each member gets its level index
    ''' and then either a coupling system (kz bit 4, expanded into the coupling arrays) or one
    ''' profile with width, pointer, thickness and flags, each passed through
    ''' Rahmenaenderungensuchen. Pointers above 5000 are member systems and are expanded into the
    ''' BS0pf arrays. After that, BSsondprs is rebuilt from the corner table and marks the affected
    ''' members for outside or inside work.
    ''' </summary>
    Sub MBZW_PFdaten(ByRef piDurchlauf As Short, ByRef ptPfRiUeb() As PfRiDatenUebernahme, ByRef BS0z As Tzaehler, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0pfdat() As Tkopplungkoordinaten, ByRef BS0prs() As Tprs, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bldupd() As Trahmenupdate)
        '******************************************************************************************
        ' Description     : MBZW_PFdaten schreibt in das Array BS0prs die Pfosten und Riegelangaben
        '                                für die Rahmenteile
        ' Parameters      : piDurchlauf1= Beschreibungsdurchlauf, 2= PartingLine-Druck, 3= PartingLine-Besatz 
        '                                       vorgegeben durch controlvariable in erf000 oder erf300
        ' Returns         : n.a.
        ' Last Changed    : 09.11.0=9 12:24
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084016

        Dim prs As Short
        Dim iy As Short
        Dim i As Short

        Dim profil As String = String.Empty
        Dim Lage As String = String.Empty

        Dim BldUpdate As Datenausbldupdate

        For prs = 1 To anzprs

            ' Each member gets a fresh update record, so values from the previous member cannot
            ' carry over.
            BldUpdate = New Datenausbldupdate
            ' Vertical members (kode 1, 3, 5) take the index of the vertical level whose rogr
            ' equals their start x. Horizontal members (2, 4, 6) take the horizontal level
            ' matching their start y. Kode 7 and unmatched members keep the level value they
            ' already had.
            Select Case prstab(prs).kode
                Case 1, 3, 5
                    'senkrechte:
                    For i = 1 To CSanzseb
                        If ebenes(i).rogr = prstab(prs).ax Then
                            BS0prs(prs).ebene = i
                            Exit For
                        End If
                    Next i
                Case 2, 4, 6
                    'waagerechte:
                    For i = 1 To CSanzweb
                        If ebenew(i).rogr = prstab(prs).ay Then
                            BS0prs(prs).ebene = i
                            Exit For
                        End If
                    Next i
            End Select

            If Not (((Asc_C(prstab(prs).ident) And 1)) > 0) Then
                'Sonderfallprofil muss hier unverändert übergeben werden
                If prstab(prs).koppl(piDurchlauf) = "1" Then
                    'Pfosten kopplung
                    ALLG_SetzeBit(BS0prs(prs).kz, &H4, 1)
                    ' The coupling system is looked up by the name in kpsys for this pass (pointer
                    ' 0 forces the search). It is appended to the coupling arrays through the
                    ' BS0kz counters, and the routine stops on a recorded error.
                    MBZW_evsystemauswerten("K", prs, piDurchlauf, CShort(0) _
                                           , prstab(prs).kpsys(piDurchlauf).ToString _
                                           , BS0z.rahmupd, BS0bldupd, BS0kz.kpu, BS0kz.kpt, BS0koppueb, BS0koppteil)
                    If xiFehlanz > 0 Then
                        csFehlerzeile = clFehlerStelle
                        Exit Sub
                    End If
                Else                          'keine VS zuweisen
                    ' Both flag bytes are cleared before the type and all later bits are set, so
                    ' only bits from this pass remain.
                    BS0prs(prs).kz = Chr(0)
                    BS0prs(prs).hz = Chr(0)
                    Select Case prstab(prs).kode
                        Case 1, 5, 7
                            profil = "P" 'Pfosten
                        Case 2, 6
                            profil = "R" 'Riegel
                        Case 3, 4
                            profil = "S" 'Segmentbögen
                            ALLG_SetzeBit(BS0prs(prs).kz, 32, 1)
                    End Select

                    If profil <> "S" Then
                        'Segmentbogen nicht bearbeiten in Durchlauf 1 Aufbau, Durchlauf  vorgegeben durch controlvariable in erf000 oder erf300
                        If piDurchlauf = 2 Then
                            ' 2. Daten in Bsystem übernehmen für Durchlauf 2
                            If (Asc_C(BS1prs(prs).kz) And &H40S) > 0 Then
                                ' In pass 2 the type comes from BS1prs instead: kz bit &H40 makes
                                ' the member a transom, otherwise a post.
                                profil = "R"
                            Else
                                profil = "P"
                            End If

                        End If
                        ' The type letter becomes a position key, and the key selects the standard
                        ' width and profile pointer for this pass.
                        Lage = MBZW_bestimmeLage(profil)
                        BldUpdate.breite = MBZW_PFbreiteausSTD(piDurchlauf, Lage)
                        BldUpdate.ptr(1) = MBZW_PFprofnrausSTD(piDurchlauf, Lage) 'Profilnummer
                        If csaftmerk.material.IsWoodOrWoodAluminum Then
                            If piDurchlauf = 1 Then
                                'Dicke übernehmen, sonst sind Nachbehandlugsbohungen fest
                                BldUpdate.eDicke = SSHbldq(BldUpdate.ptr(1)).eDicke(1)
                            End If
                        End If
                        'Bldupdate.BLDRunten zeigt nicht oben an sondern unten, da Bldupdate vom Konstrukteur eine andere Ansicht hat
                        If profil = "R" Then
                            ' Transoms are marked "X" in bldrunten before the update. The value
                            ' after the update sets jz bit 1 below.
                            BldUpdate.bldrunten = "X"
                        Else
                            BldUpdate.bldrunten = " "
                        End If
                        'Daten zurücksetzen nach Änderungsvorgang
                        BldUpdate.segm = 0
                        ' Segment and fibre fields and the remark pointer are zeroed, so the
                        ' values read after the update reflect only what Rahmenaenderungensuchen
                        ' set.
                        BldUpdate.fbptr = 0
                        BldUpdate.ptr(5) = 0


                        ' The update is searched with key "P" and the member number; width and
                        ' pointer are taken from the record afterwards.
                        Rahmenaenderungensuchen(BldUpdate, 1, &H4863, -1, "P", prs, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                        BS0prs(prs).breite = BldUpdate.breite
                        BS0prs(prs).stdptr = BldUpdate.ptr(1)

                        ' Update bits 128 and 256 become iz bits 32 and 64 with their insertion
                        ' values. Each bit is also cleared explicitly when absent, so no earlier
                        ' setting remains.
                        If (BldUpdate.iChange And 128) > 0 Then
                            ALLG_SetzeBit(BS0prs(prs).iz, 32, 1)
                            BS0prs(prs).eSoAlu(0) = BldUpdate.eEinstAlu(0)
                        Else
                            ALLG_SetzeBit(BS0prs(prs).iz, 32, 0)
                        End If
                        If (BldUpdate.iChange And 256) > 0 Then
                            ALLG_SetzeBit(BS0prs(prs).iz, 64, 1)
                            BS0prs(prs).eSoAlu(1) = BldUpdate.eEinstAlu(1)
                        Else
                            ALLG_SetzeBit(BS0prs(prs).iz, 64, 0)
                        End If

                        If csaftmerk.material.IsWoodOrWoodAluminum Then
                            If piDurchlauf = 1 Then
                                If BldUpdate.bUpdateDicke Then
                                    BS0prs(prs).eDicke = BldUpdate.eDicke
                                Else ' Damit bei zweimaligen Durchläufen nichts durcheinander kommt
                                    ' Pointers from 5000 upwards are expanded as member systems
                                    ' further down, so only smaller pointers index SSHbldq for a
                                    ' thickness.
                                    If BS0prs(prs).stdptr < 5000 Then
                                        BS0prs(prs).eDicke = SSHbldq(BS0prs(prs).stdptr).eDicke(1)
                                    End If
                                End If
                            End If
                        End If

                        BS0prs(prs).tptr = BldUpdate.ptr(5)
                        If BS0prs(prs).tptr > 0 Then
                            BSbemerkung(BS0prs(prs).tptr).kz = String.Empty
                        End If

                        If BldUpdate.bldrunten = "X" Then
                            ALLG_SetzeBit(BS0prs(prs).jz, 1, 1)
                        Else
                            ALLG_SetzeBit(BS0prs(prs).jz, 1, 0)
                        End If

                        ' In pass 1 for aluminium, plastic or alu-plus, the two low bits of segm
                        ' set jz 4 and iz 1, and the two low bits of fbptr set jz 8 and iz 2.
                        ' These bits are only ever set here, never cleared.
                        If piDurchlauf = 1 AndAlso csaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                            If (BldUpdate.segm And &H1S) = &H1S Then
                                ALLG_SetzeBit(BS0prs(prs).jz, 4, 1)
                            End If
                            If (BldUpdate.segm And &H2S) = &H2S Then
                                ALLG_SetzeBit(BS0prs(prs).iz, 1, 1)
                            End If
                            If (BldUpdate.fbptr And 1) = 1 Then
                                ALLG_SetzeBit(BS0prs(prs).jz, 8, 1)
                            End If
                            If (BldUpdate.fbptr And 2) = 2 Then
                                ALLG_SetzeBit(BS0prs(prs).iz, 2, 1)
                            End If
                        End If
                        '*** Anlage_NvgOhneFiber für Pfosten in Blendrahmen übernehmen 01.06.2011
                        For iy = 1 To 2
                            BS0prs(prs).bAnlNurFib(iy) = ptPfRiUeb(prs).bAnlNurFib(iy)
                        Next

                        ' A pointer above 5000 names a member system with index pointer minus
                        ' 5000; e.g. 5003 expands system 3. The width of the member becomes the
                        ' summed net width of the overview entry just appended at pfu.
                        If BldUpdate.ptr(1) > 5000 Then
                            MBZW_evsystemauswerten("T", prs, piDurchlauf, BldUpdate.ptr(1) - 5000, " ", BS0z.rahmupd, BS0bldupd, BS0z.pfu, BS0z.pft, BS0pfueb, BS0pfteil)
                            If xiFehlanz > 0 Then
                                csFehlerzeile = clFehlerStelle
                                Exit Sub
                            End If

                            BS0prs(prs).breite = BS0pfueb(BS0z.pfu).breite
                        Else
                            For iy = 1 To 2  'Anzahl der Ansichten (jetzt (3.3.98) immer rechts und links 1=L 2=R)
                                BS0prs(prs).yIdxFaKz(iy) = ptPfRiUeb(prs).yIdxFaKz(iy)
                            Next iy
                        End If

                    Else  'Segmentbogen

                        'Daten in Rahmenteilarray übernehmen
                        BldUpdate.ptr(1) = ptPfRiUeb(prs).iStdPtr

                        ' A segment arc takes the profile pointer saved from the old structure and
                        ' passes it through the update with key "Q". The result replaces stdptr
                        ' only when it is above 0.
                        Rahmenaenderungensuchen(BldUpdate, 1, &H2S, -1, "Q", prs, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)
                        If BldUpdate.ptr(1) > 0 Then
                            BS0prs(prs).stdptr = BldUpdate.ptr(1)
                        End If
                    End If
                End If
            End If
        Next prs
        '############################################################################################################################################################
        'Jetzt muss das Array für die Sonderfälle gebildet werden
        '############################################################################################################################################################
        BSzsondprs = 0
        ReDim BSsondprs(1) : Initialize(BSsondprs)

        ' Each corner whose first entry is a post ("P") and where neither side has connection type
        ' "D" becomes a special-case entry with both member numbers and sides. A member number
        ' listed as pnr1 in BSidpp is replaced by the pnr2 of the first match.
        For prs = 1 To anzeck
            If eckentab(prs).zutr(1).kenn = "P" Then  'Pfosten
                If eckentab(prs).zutr(1).vb <> "D" And eckentab(prs).zutr(2).vb <> "D" Then
                    'Es ist eine Vertikalverbindung vorhanden
                    BSzsondprs = BSzsondprs + 1
                    ReDim Preserve BSsondprs(BSzsondprs)
                    Initialize(BSsondprs)
                    For i = 1 To 2
                        BSsondprs(BSzsondprs).pnr(i) = eckentab(prs).zutr(i).nr
                        BSsondprs(BSzsondprs).lage(i) = eckentab(prs).zutr(i).vb
                        For iy = 1 To BSiz.idpp
                            If BSidpp(iy).pnr1 = BSsondprs(BSzsondprs).pnr(i) Then
                                BSsondprs(BSzsondprs).pnr(i) = BSidpp(iy).pnr2
                                Exit For
                            End If
                        Next iy
                    Next i
                End If
            End If
        Next prs

        'bei sonderfallpfosten die Anarbeitung Außen (Kz PRS(x).hz = Asc("A")) oder Innen (Kz PRS(x).hz = Asc("I"))
        For prs = 1 To BSzsondprs
            ' Side "A" sets hz bit 64 on the mapped member in BS0prs; any other side sets bit 128.
            For i = 1 To 2
                If BSsondprs(prs).lage(i) = "A" Then
                    ALLG_SetzeBit(BS0prs(BSsondprs(prs).pnr(i)).hz, 64, 1)
                Else
                    ALLG_SetzeBit(BS0prs(BSsondprs(prs).pnr(i)).hz, 128, 1)
                End If
            Next i
        Next prs
        '############################################################################################################################################################
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Releases what the old members hold before the member table is rebuilt. A linked remark is
    ''' marked "F", and the front and back connections go to MBZW_PFverbaufheben with a type taken
    ''' from hz. Nothing is removed from any array; entries are only flagged.
    ''' </summary>
    Sub MBZW_Pfosteninit(ByRef BS0zprs As Short, ByRef BS0prs() As Tprs, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung)
        '******************************************************************************************
        ' Description     : Sub MBZW_Pfosteninit : Die Bemerkungen , Anarbeitungen, und Verbindungen müssen 
        '                   aufgehoben werden da eine neue Aufbaustruktur wegen neuer Bedienung von umspringender
        '                   Sprossen nach Ausmaßänderung gebildet wird
        ' Parameters      : BS0zprs: Anzahl Pfosten/Riegel
        ' Returns         : n.a.
        ' Last Changed    : 17.02.98 10:14
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084018

        Dim Pf As Short
        Dim clVbArt As Short

        For Pf = 1 To BS0zprs
            If BS0prs(Pf).tptr > 0 Then
                'Bemerkungen löschen, 10.12.98
                BSbemerkung(BS0prs(Pf).tptr).kz = "F"
            End If

            If BS0prs(Pf).vbptr(1) > 0 Then
                'vorderea Verbindung löschen
                clVbArt = Asc_C(BS0prs(Pf).hz) And &H3S
                MBZW_PFverbaufheben(BS0prs(Pf).vbptr(1), clVbArt, BS0averb, BS0akverb, BS0iverb)

            End If

            If BS0prs(Pf).vbptr(2) > 0 Then
                'hintere Verbindung löschen
                clVbArt = Asc_C(BS0prs(Pf).hz) And &HCS
                MBZW_PFverbaufheben(BS0prs(Pf).vbptr(2), clVbArt, BS0averb, BS0akverb, BS0iverb)
            End If

        Next Pf
        csFehlerzeile = clFehlerStelle
    End Sub

    ''' <summary>
    ''' Same lookup as MBZW_PFbreiteausSTD, but returns the profile pointer itself: qptr from
    ''' SSHblds in pass 1 for wood, otherwise the iStdPtr of the first matching SSKrsysp entry, and
    ''' 0 when nothing matches. MBZW_PFdaten treats a result above 5000 as a member system.
    ''' </summary>
    Function MBZW_PFprofnrausSTD(ByRef piDurchlauf As Short, ByRef psLage As String) As Short
        '******************************************************************************************
        ' Description     : Mit übergabe der Lage des Rahmenteils wird die Profilnummer eingelesen
        '                   1.  Durchlauf Daten aus SSX(Standard) lesen 
        '                   2.  Durchlauf Daten aus BSX(Bloksystem) lesen
        ' Returns         : [integer]
        ' Last Changed    : 09.09.99 13:43
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084020

        MBZW_PFprofnrausSTD = 0


        Dim lage As Short 'ohne *fix
        Dim i As Short

        lage = Val(psLage)


        If piDurchlauf = 1 And csaftmerk.material.IsWoodOrWoodAluminum() Then
            MBZW_PFprofnrausSTD = SSHblds(SSHz.iIdxRsys).qptr(lage)

        Else
            For i = SSKrsysv(SSKz.iIdxRsys).iProfV To SSKrsysv(SSKz.iIdxRsys).iProfB
                If SSKrsysp(i).yLage = lage AndAlso SSKrsysp(i).yWas = 0 Then
                    ' Eintrag für PfRiProfilnr durch Selektion iWas ist 0 beim 1. Verbinder abgesichert
                    MBZW_PFprofnrausSTD = SSKrsysp(i).iStdPtr
                    csFehlerzeile = clFehlerStelle
                    Exit Function
                End If
            Next

        End If
        csFehlerzeile = clFehlerStelle

    End Function

    ''' <summary>
    ''' Marks one connection as deleted ("F") in the array chosen by piVbArt: 0 uses BS0iverb.kz, 1
    ''' or 4 uses BS0averb.kz, 2 or 8 uses BS0akverb.fz. Any other type changes nothing.
    ''' </summary>
    Sub MBZW_PFverbaufheben(ByRef piVbptr As Short, ByRef piVbArt As Short, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung)
        '******************************************************************************************
        ' Description     : Löschen der Pf/Ri-Verbindung
        ' Parameters      : piVbptr:: Position der zu löschenden Verbindung
        '                   piVBArt:: erst Position in KSS dann andere Verteilung, siehe Pf/RiStruktur
        ' Returns         : n.a.
        ' Last Changed    : 20.10.98 09:42
        '******************************************************************************************
        Dim clFehlerStelle As Integer = csFehlerzeile
        csFehlerzeile = 6084022

        Select Case piVbArt
            Case 0 'Verbinder ()
                ' A pointer beyond the array's upper bound is skipped, so a connection that no
                ' longer has an entry leaves the array untouched.
                If UBound(BS0iverb) >= piVbptr Then
                    'Sicherheit prüfen, ob Pf/Riverbindung vorhanden ist, 22.08.99
                    BS0iverb(piVbptr).kz = "F"
                End If
            Case 1, 4 'Ankoppler(1) Pfosten als Koppelteil (4)
                If UBound(BS0averb) >= piVbptr Then
                    'Sicherheit prüfen, ob Pf/Riverbindung vorhanden ist, 22.08.99
                    BS0averb(piVbptr).kz = "F"
                End If
            Case 2, 8 'Zubehör(2) Verstärkung(8)
                If UBound(BS0akverb) >= piVbptr Then
                    'Sicherheit prüfen, ob Pf/Riverbindung vorhanden ist, 22.08.99
                    BS0akverb(piVbptr).fz = "F"
                End If
        End Select

        csFehlerzeile = clFehlerStelle
    End Sub
#End Region
End Module
