Imports System.Math
Imports System.Array
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.My.Resources
Imports Telbetra.Construction.Types

Partial Module erf250

    ''' <summary>
    ''' Returns a 1-based slot in BSvbIdx. The first entry with bBelegt False is reset and reused;
    ''' otherwise the array grows by one. Slot 0 is never handed out, and the slot is marked used
    ''' before returning, so it belongs to the caller from then on.
    ''' </summary>
    Public Function VBPR_HoleVerbinderProfilIndex() As Short
        '************************************************************************
        'Zweck : Nächsten freien Wert der Verbinderprofile aus BSvbIdx
        '        ermitteln.
        '        Wenn kein freier Eintrag vorhanden ist, wird der Wert von
        '        BSz.iVbIdx um 1 erhöht und als Wert zurückgegeben.
        '        VBPR_ZuordnungIndex_Aufnehmen muß diesen Wert als Zeiger
        '        für den Verbinderfeldschlüssel einsetzen,
        '        BSvbIdx muß erhöht und der Zeiger und bBelegt muß eingetragen
        '        werden!!!
        '        vgl. VBPR_HoleVerbindungsprofil   VBPR_HoleStoßverbinderProfil
        'Parameter : sämtliche aus Profil_Include & Verb_Include)
        'Falls VBPR_HoleVerbindungsprofil nach Suche abbricht (also nicht
        'sämtliche EckVb des zger Profils durchsucht hat), dann sind die
        'bBelegt-Felder nicht initialisiert und es wird inkorrekter TERMINATE
        'abgesetztRückgabewerte : Wert des Eintrags
        '************************************************************************
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        ' Every exit path has to restore the saved csFehlerzeile; the early Exit Function does
        ' this separately.
        csFehlerzeile = 6080222

        Dim i As Short
        ' With BSz.iVbIdx = 0 the loop is skipped, and the first call returns 1.
        For i = 1 To BSz.iVbIdx Step 1
            If BSvbIdx(i).bBelegt = False Then
                TypeInit(Of TVerbinderZumProfilIndex)(i, BSvbIdx)
                ' Set after TypeInit so that the reset cannot clear the mark.
                BSvbIdx(i).bBelegt = True
                VBPR_HoleVerbinderProfilIndex = i
                csFehlerzeile = lAlteFehlerzeile
                Exit Function
            End If
        Next
        ' Only reached when every slot is in use. ReDim Preserve keeps the existing entries, and
        ' the new last slot is marked used.
        BSz.iVbIdx = BSz.iVbIdx + 1
        ReDim Preserve BSvbIdx(BSz.iVbIdx)
        Utility.Initialize(BSvbIdx)
        BSvbIdx(BSz.iVbIdx).bBelegt = True
        VBPR_HoleVerbinderProfilIndex = BSz.iVbIdx
        csFehlerzeile = lAlteFehlerzeile
    End Function
    ''' <summary>
    ''' Same slot allocation as VBPR_HoleVerbinderProfilIndex, but for BSvbDaten, with BSz.iVbDaten
    ''' as the counter.
    ''' </summary>
    Public Function VBPR_HoleVerbinderProfil() As Short
        'zugehörige Funktion: VBPR_HoleVerbinderProfilIndex
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080224

        Dim i As Short
        For i = 1 To BSz.iVbDaten Step 1
            If BSvbDaten(i).bBelegt = False Then
                TypeInit(Of TVerbinderZumProfil)(i, BSvbDaten)
                BSvbDaten(i).bBelegt = True
                VBPR_HoleVerbinderProfil = i
                csFehlerzeile = lAlteFehlerzeile
                Exit Function
            End If
        Next
        BSz.iVbDaten = BSz.iVbDaten + 1
        ReDim Preserve BSvbDaten(BSz.iVbDaten)
        Utility.Initialize(BSvbDaten)
        BSvbDaten(BSz.iVbDaten).bBelegt = True
        VBPR_HoleVerbinderProfil = BSz.iVbDaten
        csFehlerzeile = lAlteFehlerzeile
    End Function
    ''' <summary>
    ''' The angle is taken at the end point of the first element, between the first element and the
    ''' second. Index 0 of the point arrays is not used.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Winkel(psTyp1 As String, ByRef ptKoord1 As echtkoord, piPtr1 As Short, psTyp2 As String, ByRef ptKoord2 As echtkoord, piPtr2 As Short) As Single
        'Zweck: Ermittlung Winkel zwischen 2 Verbinderelementen
        'Res: Methode "ALLG_Winkel
        '     Tangentenlegung gegebenenfalls an Bogen
        '     Aufruf zwei mal bei 2 Verbindern des Eintrags
        Dim iLage As Short
        Dim afx() As Single
        Dim afy() As Single
        Dim tkoord As echtkoord

        'csFehlerzeile:
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080226

        ReDim afx(3)
        ReDim afy(3)
        'Winkel
        afx(2) = ptKoord1.ex : afy(2) = ptKoord1.ey
        ' A positive pointer marks an arc in BSbogen. Its tangent at the shared point replaces the
        ' chord, using position 2 for the first element and position 1 for the second.
        If piPtr1 > 0 Then
            iLage = 2
            With BSbogen(piPtr1)
                erfz21.ALLG_tangente(iLage, psTyp1, .mpx, .mpy, afx(2), afy(2), tkoord)
            End With
            afx(1) = tkoord.ax
            afy(1) = tkoord.ay
        Else
            afx(1) = ptKoord1.ax : afy(1) = ptKoord1.ay
        End If

        If piPtr2 > 0 Then
            iLage = 1
            With BSbogen(piPtr2)
                erfz21.ALLG_tangente(iLage, psTyp2, .mpx, .mpy, afx(2), afy(2), tkoord)
            End With
            afx(3) = tkoord.ex
            afy(3) = tkoord.ey
        Else
            afx(3) = ptKoord2.ex : afy(3) = ptKoord2.ey
        End If

        ' 3.141593 is pi rounded to six decimals, passed as a Single.
        VBPR_ZuordnungIndex_Winkel = erfz22.ALLG_Winkel("X", afx(2), afy(2), afx(1), afy(1), afx(3), afy(3), 3.141593)
        csFehlerzeile = lAlteFehlerzeile
    End Function
    ''' <summary>
    ''' piWasG stays 1 unless the partner object is divided; then it becomes 2, and piIdxG is taken
    ''' from the end of the division chain.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Aufd_Zuordnung(ByRef piWasG As Short, ByRef piIdxG As Short, ByRef piLageG As Short, piIdx As Short, piLage As Short)
        'Zweck: Zuordnung Vb an den Konstrobjekten aufHilfstabelle BS1aufdgehr (Anhang mit Eingaben An und Ta)
        'Par: piWasG -> Rückgabewert des Konstruktionstyp (1=aufd, 2=stb-aufd, 3=kopp, 4=bld, 5=blaustl, 6=Anhang mit Eingaben An und Ta)
        '     piIdxG -> Rückgabewert Konstrobjektindex
        '     piLageG -> Rückgabewert Lage im Konstrobjekt
        '     piIdx -> Index des bearbeiteten Objekts
        '     piLage -> Lage des bearbeiteten Objekts
        'Glob: BS1z
        '      BS1aufd
        '      BS1aufdgehr
        '      BS1kpmaufd
        Dim i As Short
        Dim iIdx As Short
        Dim bWeiter As Boolean

        'csFehlerzeile:
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080228

        'ermitteln Kon-Objekt für Gehrungen an anderen OBjekten
        piWasG = 1 : piIdxG = 0
        ' The first pairing that holds (piIdx, piLage) on either side wins, and the object on the
        ' other side is returned.
        For i = 1 To BS1z.aufdgehr
            If BS1aufdgehr(i).iIdx1 = piIdx AndAlso BS1aufdgehr(i).iLage1 = piLage Then
                piIdxG = BS1aufdgehr(i).iIdx2
                piLageG = BS1aufdgehr(i).iLage2
                Exit For
            ElseIf BS1aufdgehr(i).iIdx2 = piIdx AndAlso BS1aufdgehr(i).iLage2 = piLage Then
                piIdxG = BS1aufdgehr(i).iIdx1
                piLageG = BS1aufdgehr(i).iLage1
                Exit For
            End If
        Next
        ' If no pairing matched, piIdxG is still 0 here, so BS1aufd(0) is tested, and piLageG
        ' keeps the value the caller passed in.
        If BS1aufd(piIdxG).bGeteilt = True Then
            piWasG = 2
            iIdx = piIdxG
            ' Follows the BS1kpmaufd chain. Each pass takes the first entry whose iAufd(0) equals
            ' the current index and moves to iAufd(1) for position 1, otherwise to iAufd(2). The
            ' loop stops only when no entry matches.
            Do
                bWeiter = False
                For i = 1 To BS1z.iKpmAufd
                    If BS1kpmaufd(i).iAufd(0) = iIdx Then
                        bWeiter = True
                        If piLageG = 1 Then
                            iIdx = BS1kpmaufd(i).iAufd(1)
                        Else
                            iIdx = BS1kpmaufd(i).iAufd(2)
                        End If
                        Exit For
                    End If
                Next
            Loop While bWeiter
            ' 1000 is subtracted from the last index reached, so 1005 gives 5. If the first lookup
            ' already fails, the partner index itself is reduced by 1000.
            piIdxG = iIdx - 1000
        End If

        csFehlerzeile = lAlteFehlerzeile
    End Sub
    Public Sub VBPR_ZuordnungIndex_AufnehmenZeiger(piPtrVB As Short, piWas As Short, ByRef piId() As Short, Optional ByRef plGesperrteLagen As Integer = 0, Optional ByRef plFixeLagen As Integer = 0, Optional pbMerkeFixeLagen As Boolean = False)
        'Zweck: Speicherung eines Zeigers auf die Verbinderdaten im Index BSvbPrt,
        '       der Verbinderdatenzeiger muß erhöht und initialisierem und  Felder
        '       eingetragen werden
        'Par: piPtrVB -> Verweis auf BSvbDaten
        '     piWas -> Konstrtyp 1=Aufd, 2=aufd-Stb, 3=kop, 4=Bldr, 5=AstStlg
        '              Zugriff auf VBPR_HoleVerbindungsprofil
        '     piId -> Primärerschlüssel zur Verbinderiumzuweisung
        '     plGesperrteLagen wirkt nur bei Kopfplatten und wird im Zweifel
        '        nur von der  Digitaleingabe mit zu übergeben (pbMerkeFixeLagen = True)
        'Vorausgesetzter Inhalt bereitgestellt:
        '      piPtrVBP
        '      piId(0:8)   -> Die Funktion ist bei allen OBjekten identisch einsetzbar,
        '                     siehe Aufzählung dieser ID in
        '                                 erf250_Klausel Aufnehmen Verbinderzeiger)
        '      piWas=1     -> Aufnehmen=Verbinderzuordnung nach Kon-Typen

        'csFehlerzeile:
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080230

        Dim i As Short
        Dim iAnz As Short

        Dim tsVbProf(0) As TVerbinderListe
        Utility.Initialize(Of TVerbinderListe)(tsVbProf)

        ' Always appends a new entry; unlike the two VBPR_Hole functions, it never reuses a free
        ' slot.
        BSz.iVbZeiger = BSz.iVbZeiger + 1
        ReDim Preserve BSvbPtr(BSz.iVbZeiger)
        Utility.Initialize(BSvbPtr)
        BSvbPtr(BSz.iVbZeiger).iWas = piWas
        ' piId must cover indexes 0 to 8, since all nine key values are copied.
        For i = 0 To 8
            BSvbPtr(BSz.iVbZeiger).iId(i) = piId(i)
        Next i
        BSvbPtr(BSz.iVbZeiger).iPtrVb = piPtrVB
        ' piPtrVB is stored as given, including 0 and -1, but only a positive pointer loads the
        ' connector list and attaches it.
        If piPtrVB > 0 Then
            VBPR_VerbinderListe(piPtrVB, plGesperrteLagen, plFixeLagen, pbMerkeFixeLagen, iAnz, tsVbProf)
            If iAnz > 0 Then
                With BSvbPtr(BSz.iVbZeiger)
                    VBPR_VerbinderListe_Zuordnen(.iVbAnz, .iVbPtr, iAnz, tsVbProf)
                End With
            End If
        End If

        csFehlerzeile = lAlteFehlerzeile
    End Sub
    ''' <summary>
    ''' Walks every coupling with more than two parts. For both positions of each inner part it
    ''' appends one BSvbPtr entry per profile.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Ev()
        'Zweck : Zuordung der Verbinder an einer Kopfeinheit in Abhängigkeit
        '        vom Verbindertyp und der angeschlossenen Stütze
        '        Neuordnung NKZ VBDDES:
        '        Satz K013 (1. Kz Stlg-Obj(H)(0), 2. Kz DDES-Vbtyp(1:2)
        '                   3. Kz Ort DDES-Verbinder (3), 4. Kz Lage DDES-Verb(I)
        'Par : keine
        'Schematische Übersicht:
        'Erstellung der Flächen und Verbinder
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080232

        Dim i As Short
        Dim k As Short
        Dim j As Short
        Dim iZaehler As Short
        Dim iObjAnz As Short
        Dim iObjLfd As Short
        Dim iIdx As Short
        Dim iPtrVbKz As Short
        Dim iPtrVbPrf As Short
        Dim iVbAnz As Short
        Dim iGehrung As Short

        Dim aiId(8) As Short
        Dim sVbWinkel As Single
        Dim sVbTyp As String = String.Empty
        Dim tsVbProf(1) As TVerbinderAuswertungsProfile
        Utility.Initialize(Of TVerbinderAuswertungsProfile)(tsVbProf)

        ' Object type 3 in the key is the code listed for couplings in the piWasG description.
        iObjAnz = 3
        With BS1kz
            For i = 1 To .kpu Step 1
                With BS1koppueb(i)
                    If .anzt > 2 Then
                        iObjLfd = 1
                        ' Only the inner parts are processed; the first and last part of the
                        ' coupling are left out. For example, tptr = 10 and anzt = 5 give k = 11
                        ' to 13 with iObjLfd 2 to 4.
                        For k = (.tptr + 1) To (.tptr + .anzt - 2) Step 1
                            iObjLfd = iObjLfd + 1
                            'Gruppeneckverbinder
                            iVbAnz = VBPR_HoleVerbindungsProfile(BS1koppteil(k).stdptr, iGehrung, iPtrVbPrf, tsVbProf)
                            If iPtrVbPrf > 0 Then
                                VBPR_HoleID(iObjAnz, iObjLfd, aiId, i, False)
                                For j = 1 To 2 Step 1
                                    VBPR_ZuordnungIndex_InitVbProfKz(iPtrVbPrf, tsVbProf)
                                    aiId(8) = j
                                    sVbTyp = erf110n.STDK_Eckverb_Get(CInt(Asc_C(BS1koppteil(k).eckptr(j))), 1)
                                    sVbWinkel = VBPR_ZuordnungIndex_Ev_Winkel(k, j, BS1koppkoord(BS1koppteil(k).kptr).lsnr(j))
                                    ' When the left and right numbers at this position differ,
                                    ' every profile is reset to 0. Each one then goes through
                                    ' VBPR_ZuordnungIndex_Suchen with mode 2 instead of getting a
                                    ' connector record.
                                    If BS1koppkoord(BS1koppteil(k).kptr).lsnr(j) <> BS1koppkoord(BS1koppteil(k).kptr).rsnr(j) Then
                                        For iZaehler = 1 To iPtrVbPrf Step 1
                                            tsVbProf(iZaehler).iPtrVbKzDo = 0
                                        Next
                                    End If
                                    For iZaehler = 1 To iPtrVbPrf Step 1
                                        'Wird der Verbinder einbezogen
                                        aiId(7) = tsVbProf(iZaehler).iNr
                                        ' Each profile takes one of three paths. Above 0, a
                                        ' connector record is found or created and filled. At 0,
                                        ' the index is searched with mode 2. Below 0, -1 is kept.
                                        ' In every case one BSvbPtr entry is appended afterwards.
                                        If tsVbProf(iZaehler).iPtrVbKzDo > 0 Then
                                            'Verbinder in Zuordnungsindex übertragen
                                            iIdx = VBPR_ZuordnungIndex_Suchen(1, iObjAnz, aiId)
                                            If iIdx = 0 Then
                                                iPtrVbKz = VBPR_HoleVerbinderProfil()
                                                ' A new connector record is stored in the index as
                                                ' 10000 plus its BSvbDaten slot, while a found entry
                                                ' is read back by subtracting 20000. For example,
                                                ' slot 7 is passed as 10007, and an index value of
                                                ' 20007 yields slot 7. A change to either offset has
                                                ' to be matched in VBPR_ZuordnungIndex_Aufnehmen and
                                                ' VBPR_ZuordnungIndex_Suchen.
                                                VBPR_ZuordnungIndex_Aufnehmen(iIdx, 10000 + iPtrVbKz, iObjAnz, aiId)
                                                BSvbDaten(iPtrVbKz).iStdPtr = tsVbProf(iZaehler).iPtrVbVar
                                            Else
                                                iPtrVbKz = BSvbIdx(iIdx).iIdx - 20000
                                            End If
                                            'Verbinder an der Kopfeinheit analog BSz.iGrInb (TStArr)
                                            'dahinter werden die Gruppe und Blechteile gereiht, die Elemente
                                            'wurden für den Verbinder in BSvbPtr.iID(8) gekennzeichnet.
                                            'Eintrag von iPtrVbkz bis iPtrVbkz+iObjAnz
                                            '(iPtrVbKz=BSvbIdx.iIdx-20000)
                                            BSvbDaten(iPtrVbKz).sOnlineEckVb = sVbTyp
                                            BSvbDaten(iPtrVbKz).elaengeWinkel = sVbWinkel
                                        ElseIf tsVbProf(iZaehler).iPtrVbKzDo = 0 Then
                                            'die Gruppe bleibt ohne Verbindung, keine Entscheidung getroffen,
                                            'neuer Verbinder wird im Objekt angelegt
                                            iIdx = VBPR_ZuordnungIndex_Suchen(2, iObjAnz, aiId)
                                        Else
                                            'kein neuer Verbinder wird angelegt, man mißt die Profile an den
                                            'standardmäßigen Aussenprofilen aus
                                            iIdx = -1
                                        End If
                                        VBPR_ZuordnungIndex_AufnehmenZeiger(iIdx, iObjAnz, aiId)
                                    Next iZaehler 'Suchen Verbinderpart
                                Next j
                            End If
                        Next k
                    End If
                End With
            Next i
        End With
        csFehlerzeile = lAlteFehlerzeile
    End Sub
    ''' <summary>
    ''' The vertex is the start of rkoord for position 1 and the end of lkoord for position 2, and
    ''' point 1 is the other end of the same edge. Point 3 comes from the opposite edge when piVbNr
    ''' is above 1000 or BS1zwbld has type "l". Otherwise it comes from the tangent at the vertex of
    ''' the arc in BSbogen.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Ev_Winkel(piIdx As Short, piLage As Short, piVbNr As Short) As Single
        'ermittelt den Winkel zwischen Verbinderenden an Stützprofi und 2. VbProfilen
        Dim sVbWinkel As Single
        Dim afx(3) As Single
        Dim afy(3) As Single
        Dim tKoord As echtkoord
        Dim iLage As Short

        'csFehlerzeile:
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080234

        If piLage = 1 Then
            afx(2) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ax
            afy(2) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ay
            afx(1) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ex
            afy(1) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ey
            If piVbNr > 1000 Then
                afx(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ax
                afy(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ay
            Else
                If BS1zwbld(piVbNr).typ = "l" Then
                    'Bearbeiten Viereck auf Gerade
                    afx(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ax
                    afy(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ay
                Else
                    iLage = 1 'für uns von rechts nach unten legen
                    With BSbogen(BS1zwbld(piVbNr).ptr)
                        erfz21.ALLG_tangente(iLage, BS1zwbld(piVbNr).typ, .mpx, .mpy, afx(2), afy(2), tKoord)
                    End With
                    afx(3) = tKoord.ex
                    afy(3) = tKoord.ey
                End If
            End If
        Else '-- piLage = 2

            afx(2) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ex
            afy(2) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ey
            afx(1) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ax
            afy(1) = BS1koppkoord(BS1koppteil(piIdx).kptr).lkoord.ay
            If piVbNr > 1000 Then
                afx(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ex
                afy(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ey
            Else
                If BS1zwbld(piVbNr).typ = "l" Then
                    'Bearbeiten Viereck auf Gerade
                    afx(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ex
                    afy(3) = BS1koppkoord(BS1koppteil(piIdx).kptr).rkoord.ey
                Else
                    iLage = 1 'für uns von rechts nach unten legen
                    With BSbogen(BS1zwbld(piVbNr).ptr)
                        erfz21.ALLG_tangente(iLage, BS1zwbld(piVbNr).typ, .mpx, .mpy, afx(2), afy(2), tKoord)
                    End With
                    afx(3) = tKoord.ex
                    afy(3) = tKoord.ey
                End If
            End If
        End If

        sVbWinkel = erfz22.ALLG_Winkel(" ", afx(2), afy(2), afx(1), afy(1), afx(3), afy(3), 3.141593)
        ' Folds the result into 0 to 90 degrees, so 120 becomes 60 and 90 stays 90.
        If sVbWinkel > 90 Then
            sVbWinkel = 180 - sVbWinkel ' 90 - (sVbWinkel - 90)
        End If
        VBPR_ZuordnungIndex_Ev_Winkel = sVbWinkel

        csFehlerzeile = lAlteFehlerzeile
    End Function
    ''' <summary>
    ''' Handles the corners and frame divisions of built parts first, then the corners of branch
    ''' pieces, keying them with type 4 and type 5.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Bldr()
        'Zweck : Zuordung der Verbinder an einer Kopfeinheit in Abhängigkeit
        '        vom Verbindertyp und der angeschlossenen Stütze
        '        Neuordnung NKZ VBDDES:
        '        Satz K013 (1. Kz Stlg-Obj(H)(0), 2. Kz DDES-Vbtyp(1:2)
        '                   3. Kz Ort DDES-Verbinder (3), 4. Kz Lage DDES-Verb(I)
        'Par : Keine
        Dim lAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080236

        Dim b As Short
        Dim l As Short
        Dim j As Short
        Dim i As Short
        Dim k As Short
        Dim idx As Short
        Dim lage As Short
        Dim iAnzTeilungen As Short

        Dim iPtrVbKz As Short
        Dim iPtrVbPrf As Short

        Dim iVbAnz As Short
        Dim iVbNr As Short
        Dim iGehrung As Short
        Dim iGehrungsKz As Short
        Dim bObere2 As Boolean
        Dim aiId(8) As Short
        Dim aiIdK(8) As Short
        Dim sVbWinkel As Single
        Dim sVbTyp As String = String.Empty
        Dim tspRpt(1) As RahmenTeilungsZeile
        Utility.Initialize(Of RahmenTeilungsZeile)(tspRpt)
        Dim tsVbProf(1) As TVerbinderAuswertungsProfile
        Utility.Initialize(Of TVerbinderAuswertungsProfile)(tsVbProf)
        Dim bForceAuto(1) As Boolean

        For b = 1 To BS1z.bld Step 1
            With BS1bld(b)
                ' A built part is skipped when fz is "F", when bit &H40 of kz or bit &H1 of jz is
                ' set, or when stdptr is 1000 or above.
                If .fz <> "F" AndAlso (Asc_C(.kz) And &H40) = 0 AndAlso (Asc_C(.jz) And &H1) = 0 AndAlso .stdptr < 1000 Then

                    'Ecken vorhanden
                    j = 4
                    iVbAnz = VBPR_HoleVerbindungsProfile(.stdptr, iVbNr, iPtrVbPrf, tsVbProf)
                    If iPtrVbPrf > 0 Then
                        VBPR_HoleID(j, b, aiId, 0, False)
                        For l = 1 To 2 Step 1
                            VBPR_ZuordnungIndex_InitVbProfKz(iPtrVbPrf, tsVbProf)
                            ' ReDim without Preserve clears all flags to False for each position,
                            ' so a skip forced at position 1 does not carry over to position 2.
                            ReDim bForceAuto(iPtrVbPrf)
                            i = iVbAnz : aiId(8) = l : aiId(7) = 0
                            'Verbinderindex suchen
                            If .vbptr(l) > 0 Then
                                'iPtrVbPrf=Platz im TSVbProf bei Start Verbinderprofilermittlung
                                'i= Platz im BSvbProf
                                sVbTyp = VBPR_ZuordnungIndex_Bldr_EckVb(False, b, l, iGehrung, aiIdK, iGehrungsKz, sVbWinkel, BS1bld)
                                ' For corner types starting with G, K or W, every profile except
                                ' iVbNr is flagged in bForceAuto and gets no BSvbPtr entry at this
                                ' corner.
                                If InStr("GKW", Left(sVbTyp, 1)) > 0 Then
                                    For idx = 1 To iPtrVbPrf Step 1
                                        If idx <> iVbNr Then bForceAuto(idx) = True
                                    Next idx
                                End If
                                If Left(sVbTyp, 1) = "G" Then
                                    If VBPR_EintragGehrungVorhanden(j, aiId) = True Then
                                        i = -1
                                    Else
                                        Call VBPR_EintragGehrungAufnehmen(j, aiId, iGehrung, aiIdK)
                                        If SSAverb(iVbAnz).iGehrung = 0 Then
                                            i = 0
                                        ElseIf iVbAnz <> VBPR_HoleVerbindungsKz(iGehrungsKz) Then
                                            i = 0
                                        End If
                                    End If
                                End If
                                ' Only profile iVbNr receives the decision held in i. It is iVbAnz
                                ' by default, -1 when the Gehrung entry already exists, and 0 when
                                ' the entry was recorded just now but SSAverb has no Gehrung or
                                ' the connection code differs.
                                tsVbProf(iVbNr).iPtrVbKzDo = i
                                For idx = 1 To iPtrVbPrf Step 1
                                    If bForceAuto(idx) = False Then
                                        'Wird der Verbinder einbezogen
                                        aiId(7) = tsVbProf(idx).iNr
                                        If tsVbProf(idx).iPtrVbKzDo > 0 Then
                                            'Verbinder in Zuordnungsindex übertragen
                                            iPtrVbKz = VBPR_ZuordnungIndex_Suchen(1, j, aiId)
                                            If iPtrVbKz = 0 Then
                                                k = VBPR_HoleVerbinderProfil()
                                                VBPR_ZuordnungIndex_Aufnehmen(iPtrVbKz, 10000 + k, j, aiId)
                                                BSvbDaten(k).iStdPtr = tsVbProf(idx).iPtrVbVar
                                            Else
                                                k = BSvbIdx(iPtrVbKz).iIdx - 20000
                                            End If
                                            BSvbDaten(k).sOnlineEckVb = sVbTyp
                                            BSvbDaten(k).elaengeWinkel = sVbWinkel
                                        ElseIf tsVbProf(idx).iPtrVbKzDo = 0 Then
                                            'die Gruppe bleibt ohne Verbindung, keine Entscheidung getroffen,
                                            'neuer Verbinder wird im Objekt angelegt
                                            iPtrVbKz = VBPR_ZuordnungIndex_Suchen(2, j, aiId)
                                        Else
                                            'kein neuer Verbinder wird angelegt, man mißt die Profile an den
                                            'standardmäßigen Aussenprofilen aus
                                            iPtrVbKz = -1
                                        End If
                                        VBPR_ZuordnungIndex_AufnehmenZeiger(iPtrVbKz, j, aiId)
                                    End If
                                Next idx
                            End If
                        Next l
                        '** Für den Verbinder an der RAhmenteilung ein Ende erzeugen!!
                        ReDim tspRpt(1)
                        Utility.Initialize(Of RahmenTeilungsZeile)(tspRpt)
                        bObere2 = False
                        Call RahmenTeilungen(b, bObere2, iAnzTeilungen, tspRpt, BS1z, BS1bld, BS1prs, BS1bldupd, BS1aufd, BS1zusaufd, False)
                        For idx = 1 To iAnzTeilungen
                            ' Frame-division ends use 101, 102 and so on in aiId(8). This keeps
                            ' them apart from corner positions 1 and 2 under the same object key.
                            aiId(8) = 100 + idx : ReDim bForceAuto(iPtrVbPrf)
                            For i = 1 To iPtrVbPrf Step 1
                                VBPR_ZuordnungIndex_InitVbProfKz(iPtrVbPrf, tsVbProf)
                                'Wird der Verbinder einbezogen
                                aiId(7) = tsVbProf(i).iNr
                                If tsVbProf(i).iPtrVbKzDo > 0 Then
                                    'Verbinder in Zuordnungsindex übertragen
                                    iPtrVbKz = VBPR_ZuordnungIndex_Suchen(1, j, aiId)
                                    If iPtrVbKz = 0 Then
                                        k = VBPR_HoleVerbinderProfil()
                                        VBPR_ZuordnungIndex_Aufnehmen(iPtrVbKz, 10000 + k, j, aiId)
                                        BSvbDaten(k).iStdPtr = tsVbProf(i).iPtrVbVar
                                    Else
                                        k = BSvbIdx(iPtrVbKz).iIdx - 20000
                                    End If
                                    ' Division ends always get type "LS" and a fixed angle of 180.
                                    BSvbDaten(k).sOnlineEckVb = "LS"
                                    BSvbDaten(k).elaengeWinkel = 180
                                ElseIf tsVbProf(i).iPtrVbKzDo = 0 Then
                                    'die Gruppe bleibt ohne Verbindung, keine Entscheidung getroffen,
                                    'neuer Verbinder wird im Objekt angelegt
                                    iPtrVbKz = VBPR_ZuordnungIndex_Suchen(2, j, aiId)
                                Else
                                    'kein neuer Verbinder wird angelegt, man mißt die Profile an den
                                    'standardmäßigen Aussenprofilen aus
                                    iPtrVbKz = -1
                                End If
                                VBPR_ZuordnungIndex_AufnehmenZeiger(iPtrVbKz, j, aiId)
                            Next i
                        Next idx

                    End If
                End If
            End With
        Next b
        '2. astanschlüsse (data in 570 prüfen, ob Winkelrichtig)
        For l = 1 To BSstpz(1).iAnzBl Step 1
            'einträge sind nur zu erzeugen wenn seitlich nicht gekappt wurde
            If (Asc_C(BSblaustlg(l).jz) And &H1) = 0 Then
                ' Object type 5 is the code listed for branch pieces in the piWas description.
                j = 5 'Kz für Aststück Stützenlagerung
                iVbAnz = VBPR_HoleVerbindungsProfile(BSblaustlg(l).stdptr, iVbNr, iPtrVbPrf, tsVbProf)
                If iPtrVbPrf > 0 Then
                    VBPR_HoleID(j, l, aiId, 0, False)
                    'Ecken index suchen
                    For lage = 1 To 2 Step 1 'vbptr= 0 ist Anfang!!
                        VBPR_ZuordnungIndex_InitVbProfKz(iPtrVbPrf, tsVbProf)
                        ReDim bForceAuto(iPtrVbPrf)
                        i = iVbAnz : aiId(8) = lage : aiId(7) = 0
                        If BSblaustlg(l).vbptr(lage) > 0 Then
                            sVbTyp = VBPR_ZuordnungIndex_Bldr_EckVb(True, l, lage, iGehrung, aiIdK, iGehrungsKz, sVbWinkel, BSblaustlg)
                            If InStr("GKW", Left(sVbTyp, 1)) > 0 Then
                                For idx = 1 To iPtrVbPrf Step 1
                                    If idx <> iVbNr Then bForceAuto(idx) = True
                                Next idx
                            End If
                            If Left(sVbTyp, 1) = "G" Then
                                If VBPR_EintragGehrungVorhanden(j, aiId) = True Then
                                    i = -1
                                Else
                                    Call VBPR_EintragGehrungAufnehmen(j, aiId, iGehrung, aiIdK)
                                    If SSAverb(iVbAnz).iGehrung = 0 Then
                                        i = 0
                                    ElseIf iVbAnz <> VBPR_HoleVerbindungsKz(iGehrungsKz) Then
                                        i = 0
                                    End If
                                End If
                            ElseIf sVbTyp = "LS" Then
                                ' At position 1 of a branch piece of type "LS", all profiles are
                                ' set to -1. Each one then gets an index entry of -1 and no
                                ' connector record.
                                If lage = 1 Then
                                    'Aststücke nur von links anschließende Verbinder
                                    i = -1
                                    For idx = 1 To iPtrVbPrf Step 1
                                        tsVbProf(idx).iPtrVbKzDo = -1
                                    Next idx
                                End If
                            End If
                            For idx = 1 To iPtrVbPrf Step 1
                                'Wird der Verbinder einbezogen
                                aiId(7) = tsVbProf(idx).iNr
                                If tsVbProf(idx).iPtrVbKzDo > 0 Then
                                    'Verbinder in Zuordnungsindex übertragen
                                    iPtrVbKz = VBPR_ZuordnungIndex_Suchen(1, j, aiId)
                                    If iPtrVbKz = 0 Then
                                        k = VBPR_HoleVerbinderProfil()
                                        VBPR_ZuordnungIndex_Aufnehmen(iPtrVbKz, 10000 + k, j, aiId)
                                        BSvbDaten(k).iStdPtr = tsVbProf(idx).iPtrVbVar
                                    Else
                                        k = BSvbIdx(iPtrVbKz).iIdx - 20000
                                    End If
                                    BSvbDaten(k).sOnlineEckVb = sVbTyp
                                    BSvbDaten(k).elaengeWinkel = sVbWinkel
                                ElseIf tsVbProf(idx).iPtrVbKzDo = 0 Then
                                    'die Gruppe bleibt ohne Verbindung, keine Entscheidung getroffen,
                                    'neuer Verbinder wird im Objekt angelegt
                                    iPtrVbKz = VBPR_ZuordnungIndex_Suchen(2, j, aiId)
                                Else
                                    'kein neuer Verbinder wird angelegt, man mißt die Profile an den
                                    'standardmäßigen Aussenprofilen aus
                                    iPtrVbKz = -1
                                End If
                                VBPR_ZuordnungIndex_AufnehmenZeiger(iPtrVbKz, j, aiId)
                            Next idx
                        End If
                    Next lage
                End If
            End If
        Next l

        csFehlerzeile = lAlteFehlerzeile
    End Sub
End Module
