Imports Telbetra.Construction.Types

Partial Public Module erf250

    ''' <summary>
    ''' Schlüssel iId(0 To 6) eines Konstruktionsobjekts für die Verbinderzuordnung: Objekttyp
    ''' piWas (1 Aufdopplung, 2 Stb-Aufdopplung, 3 Kopplung, 4 Blendrahmen, 5 Aststück, 7
    ''' Pfosten/Riegel, 8 Flügelseite, 9 Einleger, 10 Sprosse), die Stücknummer (snr) des Objekts,
    ''' sonst (und bei pbNachIndex) sein Index, und piZusatz (z.B. die Kopplung). iId(7) (Profil)
    ''' und iId(8) (Lage) setzt der Aufrufer.
    ''' </summary>
    Public Sub VBPR_HoleID(ByVal piWas As Short, ByVal piIdx As Short, ByRef piId() As Short, ByVal piZusatz As Short, ByVal pbNachIndex As Boolean)
        Dim i As Short
        For i = 0 To 8
            piId(i) = 0
        Next i

        piId(0) = piWas
        piId(1) = piIdx
        If Not pbNachIndex AndAlso piIdx > 0 Then
            Select Case piWas
                Case 1
                    piId(1) = BS1aufd(piIdx).snr
                Case 2
                    piId(1) = BS1zusaufd(piIdx).snr
                Case 4
                    piId(1) = BS1bld(piIdx).snr
                Case 5
                    piId(1) = BSblaustlg(piIdx).snr
                Case 8
                    piId(1) = BS1felds(piIdx).snr
            End Select
        End If
        piId(2) = piZusatz
    End Sub

    ''' <summary>
    ''' Verbinderkennzeichen (Verbinder der Verbindervariante) des maßgebenden Profils zum
    ''' Standardzeiger piStdPtr; 0 ohne Standardzeiger oder Verbindervariante.
    ''' </summary>
    Public Function VBPR_HoleVerbindungsKz(ByVal piStdPtr As Short) As Short
        Dim iIdxVbKz As Short
        Dim iAnz As Short
        Dim tVbProf(1) As TVerbinderAuswertungsProfile
        Dim iVb As Short = VBPR_HoleVerbindungsProfile(piStdPtr, iIdxVbKz, iAnz, tVbProf)
        If iVb < 0 Then iVb = 0
        Return iVb
    End Function

    ''' <summary>
    ''' Vor jeder Lage bekommt jedes Profil wieder seinen eigenen Verbinder als Entscheidung
    ''' (iPtrVbKzDo = iPtrVbKz); die Gehrungsprüfungen ändern sie danach.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_InitVbProfKz(ByVal piAnz As Short, ByRef ptVbProf() As TVerbinderAuswertungsProfile)
        Dim i As Short
        For i = 1 To piAnz
            ptVbProf(i).iPtrVbKzDo = ptVbProf(i).iPtrVbKz
        Next i
    End Sub

    ''' <summary>
    ''' piAktion 1 (vor der Zuordnung): im letzten Lauf neu angelegte Verbinder (Index 10000 +
    ''' Datensatz) gelten jetzt als vorhanden (20000 + Datensatz), damit Suchen(1) sie findet.
    ''' piAktion 2 (nach der Zuordnung): Ketten, die in diesem Lauf nicht wieder zugeordnet und
    ''' nicht neu angelegt wurden, werden samt ihren Verbinderdaten freigegeben.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Bereinigen(ByVal piAktion As Short)
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080240

        Dim i As Short
        Dim iW As Short
        For i = 1 To BSz.iVbIdx
            If BSvbIdx(i).bBelegt Then
                If piAktion = 1 Then
                    If BSvbIdx(i).iIdx > 10000 AndAlso BSvbIdx(i).iIdx < 20000 Then
                        BSvbIdx(i).iIdx = CShort(BSvbIdx(i).iIdx + 10000)
                    End If
                ElseIf BSvbIdx(i).iWas > 0 AndAlso Not BSvbIdx(i).bZugeordnet _
                    AndAlso Not (BSvbIdx(i).iIdx > 10000 AndAlso BSvbIdx(i).iIdx < 20000) Then
                    iW = i
                    Do
                        BSvbIdx(iW).bBelegt = False
                        If BSvbIdx(iW).iIdx > 20000 Then
                            BSvbDaten(BSvbIdx(iW).iIdx - 20000).bBelegt = False
                        End If
                        iW = BSvbIdx(iW).iWptr
                    Loop While iW > 0 AndAlso BSvbIdx(iW).bBelegt
                End If
            End If
        Next i

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Eckverbindung an der Lage piLage des Blendrahmen- oder Aststücks piIdx (Tabelle nach
    ''' kz-Bits wie REV_tabindex_2: Außen-, Außenkopf- oder Zwischenverbindung) und die Angaben
    ''' zum Gehrungspartner (Vorgänger bzw. Nachfolger): Objekttyp piGehrung, Schlüssel piIdG,
    ''' Standardzeiger piGehrungsKz und der Winkel peWinkel zwischen beiden.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Bldr_EckVb(ByVal pbAst As Boolean, ByVal piIdx As Short, ByVal piLage As Short, _
                                                   ByRef piGehrung As Short, ByRef piIdG() As Short, ByRef piGehrungsKz As Short, _
                                                   ByRef peWinkel As Single, ByRef BS0bld() As Tblendrahmen) As String
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080242

        Dim sEckVb As String = "  "
        Dim iVptr As Short = BS0bld(piIdx).vbptr(piLage)
        Dim iVerb As Integer
        If piLage = 1 Then
            iVerb = Asc_C(BS0bld(piIdx).kz) And 6
        Else
            iVerb = Asc_C(BS0bld(piIdx).kz) And 24
        End If
        If iVptr > 0 Then
            Select Case iVerb
                Case 0
                    sEckVb = erf110n.STDK_Eckverb_Get(BS1averb(iVptr).ptr, 1)
                Case 4, 16
                    sEckVb = erf110n.STDK_Eckverb_Get(BS1akverb(iVptr).ptr, 1)
                Case 6, 24
                    sEckVb = erf110n.STDK_Eckverb_Get(BS1zverb(iVptr).ptr, 1)
            End Select
        End If

        Dim iPartner As Short
        Dim iEins As Short = 1
        If piLage = 1 Then
            iPartner = Vorgaengerbld(piIdx, iEins, BS0bld)
        Else
            iPartner = Nachfolgerbld(piIdx, iEins, BS0bld)
        End If
        piGehrung = If(pbAst, 5S, 4S)
        piGehrungsKz = 0
        peWinkel = 180
        If iPartner > 0 AndAlso iPartner <> piIdx Then
            VBPR_HoleID(piGehrung, iPartner, piIdG, 0, False)
            piIdG(8) = CShort(3 - piLage)
            piGehrungsKz = BS0bld(iPartner).stdptr
            If piLage = 1 Then
                peWinkel = VBPR_ZuordnungIndex_Winkel(CStr(BS0bld(iPartner).typ), BS0bld(iPartner).aussen, BS0bld(iPartner).ptr, _
                                                      CStr(BS0bld(piIdx).typ), BS0bld(piIdx).aussen, BS0bld(piIdx).ptr)
            Else
                peWinkel = VBPR_ZuordnungIndex_Winkel(CStr(BS0bld(piIdx).typ), BS0bld(piIdx).aussen, BS0bld(piIdx).ptr, _
                                                      CStr(BS0bld(iPartner).typ), BS0bld(iPartner).aussen, BS0bld(iPartner).ptr)
            End If
        End If

        csFehlerzeile = miFehlerzeileAlt
        Return sEckVb
    End Function

    ''' <summary>
    ''' Verbinderzuordnung an beiden Enden eines Objekts (Pfosten/Riegel, Flügelseite, Einleger,
    ''' Sprosse): je Lage mit Verbindung und je Profil mit Verbinderkennzeichen wird der Verbinder
    ''' gesucht oder angelegt (Eckverbindung psEckVb, Winkel peWinkel) und der Zeiger aufgenommen,
    ''' wie in VBPR_ZuordnungIndex_Bldr.
    ''' </summary>
    Private Sub VBPR_ZuordnungIndex_Objekt(ByVal piWas As Short, ByVal piIdx As Short, ByVal piStdPtr As Short, ByVal piZusatz As Short, _
                                           ByRef pbEnde() As Boolean, ByRef psEckVb() As String, ByRef peWinkel() As Single)
        Dim iVbNr As Short
        Dim iAnzProf As Short
        Dim tsVbProf(1) As TVerbinderAuswertungsProfile
        Utility.Initialize(Of TVerbinderAuswertungsProfile)(tsVbProf)
        Dim aiId(8) As Short
        Dim l As Short
        Dim idx As Short
        Dim iPtrVbKz As Short
        Dim k As Short

        VBPR_HoleVerbindungsProfile(piStdPtr, iVbNr, iAnzProf, tsVbProf)
        If iAnzProf = 0 Then Exit Sub
        VBPR_HoleID(piWas, piIdx, aiId, piZusatz, False)

        For l = 1 To 2
            If pbEnde(l) Then
                VBPR_ZuordnungIndex_InitVbProfKz(iAnzProf, tsVbProf)
                aiId(8) = l
                For idx = 1 To iAnzProf
                    aiId(7) = tsVbProf(idx).iNr
                    If tsVbProf(idx).iPtrVbKzDo > 0 Then
                        iPtrVbKz = VBPR_ZuordnungIndex_Suchen(1, piWas, aiId)
                        If iPtrVbKz = 0 Then
                            k = VBPR_HoleVerbinderProfil()
                            VBPR_ZuordnungIndex_Aufnehmen(iPtrVbKz, 10000 + k, piWas, aiId)
                            BSvbDaten(k).iStdPtr = tsVbProf(idx).iPtrVbVar
                        Else
                            k = BSvbIdx(iPtrVbKz).iIdx - 20000S
                        End If
                        BSvbDaten(k).sOnlineEckVb = psEckVb(l)
                        BSvbDaten(k).elaengeWinkel = peWinkel(l)
                    ElseIf tsVbProf(idx).iPtrVbKzDo = 0 Then
                        iPtrVbKz = VBPR_ZuordnungIndex_Suchen(2, piWas, aiId)
                    Else
                        iPtrVbKz = -1
                    End If
                    VBPR_ZuordnungIndex_AufnehmenZeiger(iPtrVbKz, piWas, aiId)
                Next idx
            End If
        Next l
    End Sub

    ''' <summary>
    ''' Verbinder an den Enden der Pfosten und Riegel (innenliegende Verbindungen BS1iverb,
    ''' Anschluss im rechten Winkel).
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_PfRie()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080244

        Dim i As Short
        For i = 1 To BS1z.PRS
            If BS1prs(i).kz <> "F"c AndAlso BS1prs(i).stdptr > 0 AndAlso BS1prs(i).stdptr < 1000 Then
                VBPR_ZuordnungIndex_Innen(7, i, BS1prs(i).stdptr, BS1prs(i).vbptr)
            End If
        Next i

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Verbinder an beiden Enden eines Objekts mit innenliegenden Verbindungen (BS1iverb über
    ''' piVbPtr), Anschluss im rechten Winkel.
    ''' </summary>
    Private Sub VBPR_ZuordnungIndex_Innen(ByVal piWas As Short, ByVal piIdx As Short, ByVal piStdPtr As Short, ByVal piVbPtr() As Short)
        Dim l As Short
        Dim bEnde(2) As Boolean
        Dim sEckVb(2) As String
        Dim eWinkel(2) As Single
        For l = 1 To 2
            bEnde(l) = piVbPtr(l) > 0
            sEckVb(l) = "  "
            eWinkel(l) = 90
            If bEnde(l) Then sEckVb(l) = erf110n.STDK_Eckverb_Get(BS1iverb(piVbPtr(l)).ptr, 1)
        Next l
        VBPR_ZuordnungIndex_Objekt(piWas, piIdx, piStdPtr, 0, bEnde, sEckVb, eWinkel)
    End Sub

    ''' <summary>
    ''' Verbinder an den Ecken der Flügelseiten: kz-Bit 8 (Lage 1) bzw. 16 (Lage 2) wählt die
    ''' Außenkopf- statt der Außenverbindung; der Winkel liegt zwischen der Seite und ihrem
    ''' Vorgänger (zptr) bzw. Nachfolger (wptr).
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Flg()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080246

        Dim i As Short
        Dim l As Short
        Dim iNb As Short
        Dim iVptr As Short
        Dim bEnde(2) As Boolean
        Dim sEckVb(2) As String
        Dim eWinkel(2) As Single
        For i = 1 To BS1fz.fseite
            If BS1felds(i).kz <> "F"c AndAlso BS1felds(i).stdptr > 0 AndAlso BS1felds(i).stdptr < 1000 Then
                For l = 1 To 2
                    iVptr = BS1felds(i).vbptr(l)
                    bEnde(l) = iVptr > 0
                    sEckVb(l) = "  "
                    eWinkel(l) = 90
                    If bEnde(l) Then
                        If (Asc_C(BS1felds(i).kz) And (4 + 4 * l)) = 0 Then
                            sEckVb(l) = erf110n.STDK_Eckverb_Get(BS1averb(iVptr).ptr, 1)
                        Else
                            sEckVb(l) = erf110n.STDK_Eckverb_Get(BS1akverb(iVptr).ptr, 1)
                        End If
                        If l = 1 Then
                            iNb = BS1felds(i).zptr
                            If iNb > 0 Then eWinkel(l) = VBPR_ZuordnungIndex_Winkel(CStr(BS1felds(iNb).typ), BS1felds(iNb).aussen, BS1felds(iNb).ptr, _
                                                                                  CStr(BS1felds(i).typ), BS1felds(i).aussen, BS1felds(i).ptr)
                        Else
                            iNb = BS1felds(i).wptr
                            If iNb > 0 Then eWinkel(l) = VBPR_ZuordnungIndex_Winkel(CStr(BS1felds(i).typ), BS1felds(i).aussen, BS1felds(i).ptr, _
                                                                                  CStr(BS1felds(iNb).typ), BS1felds(iNb).aussen, BS1felds(iNb).ptr)
                        End If
                    End If
                Next l
                VBPR_ZuordnungIndex_Objekt(8, i, BS1felds(i).stdptr, 0, bEnde, sEckVb, eWinkel)
            End If
        Next i

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Verbinder an den Enden der Einleger (BS1einlf; ausgeblendete Einleger mit kz-Bit 8 und
    ''' geteilte nicht).
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Einl()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080248

        Dim i As Short
        Dim e As Short
        For i = 1 To BS1fz.einlf
            e = BS1einlf(i)
            If e > 0 AndAlso (Asc_C(BS1einl(e).kz) And 8) = 0 AndAlso Not BS1einl(e).bGeteilt _
                AndAlso BS1einl(e).stdptr > 0 AndAlso BS1einl(e).stdptr < 1000 Then
                VBPR_ZuordnungIndex_Innen(9, e, BS1einl(e).stdptr, BS1einl(e).vbptr)
            End If
        Next i

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Verbinder an den Enden der Sprossen: Standardzeiger wie in ZPPR_ZuordnungIndex_Spr,
    ''' stumpfer Anschluss ("LS") im rechten Winkel.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Spr()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080250

        Dim i As Short
        Dim iSprTyp As Short
        Dim iStdPtr As Short
        Dim bEnde() As Boolean = {False, True, True}
        Dim sEckVb() As String = {"", "LS", "LS"}
        Dim eWinkel() As Single = {0, 90, 90}
        For i = 1 To BSz.sprosse
            If BSspr(i).kz <> "F"c Then
                iSprTyp = ALLG_SprossenTyp(i)
                If iSprTyp < 6 Then
                    iStdPtr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 1)
                    If iStdPtr > 0 AndAlso iStdPtr < 1000 Then
                        VBPR_ZuordnungIndex_Objekt(10, i, iStdPtr, 0, bEnde, sEckVb, eWinkel)
                    End If
                End If
            End If
        Next i

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Verbinderstücke zum Verbinderdatensatz piPtrVB: die Daten der Verbindervariante
    ''' (SSAverbdaten), deren Eckverbindung zu sOnlineEckVb passt, deren Winkelbereich den Winkel
    ''' enthält und deren Lage nicht in plGesperrteLagen (Bit Lage-1) gesperrt ist. Mit
    ''' pbMerkeFixeLagen werden die verwendeten Lagen in plFixeLagen gemerkt.
    ''' </summary>
    Public Sub VBPR_VerbinderListe(ByVal piPtrVB As Short, ByRef plGesperrteLagen As Integer, ByRef plFixeLagen As Integer, ByVal pbMerkeFixeLagen As Boolean, _
                                   ByRef piAnz As Short, ByRef ptVbListe() As TVerbinderListe)
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080252

        piAnz = 0
        ReDim ptVbListe(0)
        Utility.Initialize(ptVbListe)

        Dim iVar As Short = BSvbDaten(piPtrVB).iStdPtr
        If iVar <= 0 OrElse iVar > UBound(SSAverbvar) Then
            csFehlerzeile = miFehlerzeileAlt
            Exit Sub
        End If

        Dim sEckVb As String = Trim(BSvbDaten(piPtrVB).sOnlineEckVb)
        Dim eWinkel As Single = BSvbDaten(piPtrVB).elaengeWinkel
        Dim d As Short
        Dim lBit As Integer
        For d = SSAverbvar(iVar).iPtrDaten To CShort(SSAverbvar(iVar).iPtrDaten + SSAverbvar(iVar).iAnzDaten - 1)
            With SSAverbdaten(d)
                Dim sOnline As String = Trim(.sOnline)
                If sOnline <> String.Empty AndAlso Left(sEckVb, Len(sOnline)) <> sOnline Then Continue For
                If eWinkel < .eWinkelVon OrElse (.eWinkelBis > 0 AndAlso eWinkel > .eWinkelBis) Then Continue For
                lBit = 0
                If .iLage > 0 AndAlso .iLage < 31 Then lBit = CInt(2 ^ (.iLage - 1))
                If (plGesperrteLagen And lBit) <> 0 Then Continue For

                piAnz = piAnz + 1S
                ReDim Preserve ptVbListe(piAnz)
                Utility.Initialize(ptVbListe)
                ptVbListe(piAnz).eLaenge = .eLaenge
                ptVbListe(piAnz).iStdPtr = .iPtrVerb
                ptVbListe(piAnz).iPtrVb = piPtrVB
                ptVbListe(piAnz).iIdxEckVb = d
                ptVbListe(piAnz).yLage = CByte(.iLage)
                ptVbListe(piAnz).sOnline = sEckVb
                If pbMerkeFixeLagen Then plFixeLagen = plFixeLagen Or lBit
            End With
        Next d

        csFehlerzeile = miFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Hängt die Verbinderstücke an BSvbListe an; piVbPtr zeigt auf das erste, piVbAnz zählt sie.
    ''' </summary>
    Public Sub VBPR_VerbinderListe_Zuordnen(ByRef piVbAnz As Short, ByRef piVbPtr As Short, ByVal piAnz As Short, ByRef ptVbListe() As TVerbinderListe)
        Dim i As Short
        piVbPtr = BSz.iVbListe + 1S
        piVbAnz = piAnz
        ReDim Preserve BSvbListe(BSz.iVbListe + piAnz)
        Utility.Initialize(BSvbListe)
        For i = 1 To piAnz
            BSz.iVbListe = BSz.iVbListe + 1S
            BSvbListe(BSz.iVbListe) = ptVbListe(i).Clone()
        Next i
    End Sub

    ''' <summary>
    ''' Fasst die Verbinderstücke der Liste je Verbinderprofil zusammen (BSvbZumSet: Profil,
    ''' Anzahl, "/Index"-Liste) und lässt dann VBPR_VerbindersetZuordnung die passenden Sets
    ''' wählen.
    ''' </summary>
    Public Sub VBPR_VerbindersetAuswertung()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080254

        Dim i As Short
        Dim j As Short
        BSz.iVbZumSet = 0
        ReDim BSvbZumSet(0)
        Utility.Initialize(BSvbZumSet)
        For i = 1 To BSz.iVbListe
            If BSvbListe(i).iStdPtr > 0 Then
                For j = 1 To BSz.iVbZumSet
                    If BSvbZumSet(j).iStdPtr = BSvbListe(i).iStdPtr Then Exit For
                Next j
                If j > BSz.iVbZumSet Then
                    BSz.iVbZumSet = BSz.iVbZumSet + 1S
                    ReDim Preserve BSvbZumSet(BSz.iVbZumSet)
                    Utility.Initialize(BSvbZumSet)
                    j = BSz.iVbZumSet
                    BSvbZumSet(j).iStdPtr = BSvbListe(i).iStdPtr
                End If
                BSvbZumSet(j).iAnz = BSvbZumSet(j).iAnz + 1S
                BSvbZumSet(j).sIdxVbListe = BSvbZumSet(j).sIdxVbListe & "/" & i.ToString()
            End If
        Next i

        VBPR_VerbindersetZuordnung()

        csFehlerzeile = miFehlerzeileAlt
    End Sub

End Module
