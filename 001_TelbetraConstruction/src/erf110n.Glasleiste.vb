' Reads glazing-bead and sash-frame definitions from a line-based input stream into the shared SSK
' tables. Each routine pulls lines with Input_C until EOF_C or its own closing tag. It splits each
' line with STDK_HoleDaten into a field name and content, then acts on the name. Nested blocks are
' handed to a sub-reader that consumes its own lines from the same stream, so the order of calls
' follows the order of tags in the input. STDK_GlasLeiste looks up or appends an SSKgll entry and
' passes its Allg block to STDK_Glasleiste_Allg, which can detect a duplicate short name and undo
' the append.
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Interop.Parameter

Imports Telbetra.Construction.Base.Oefen10


Partial Public Module erf110n

    ''' <summary>
    ''' Each "Lage" tag creates one entry in column j of ptRahmen, counted in piAnz(j), and the tags
    ''' after it (Lagebezug, VerbLU/VerbRO, HauptProfil, Versatzmass) change that latest entry. With
    ''' pyWas 0 it also fills pyLage and psVerb for positions 1 to 4. Reading stops at
    ''' "/Rahmenzeile" or "/Einlegerzeile".
    ''' </summary>
    Public Sub STDK_Fluegelsystem_Rahmen_Rahmenzeile(ByVal pbRahmen As Boolean, ByRef pyWas As Byte, ByRef pyLage(,) As Byte, ByRef psVerb(,) As String, _
                                                     ByRef piAnz() As Short, ByRef ptRahmen(,) As TKSflgsystemProfil)

        Const csSUB As String = "STDK_Fluegelsystem_Rahmen_Rahmenzeile"
        ' Every routine here saves the caller's error location marker, sets its own code and
        ' restores the saved value on each exit, so after return csFehlerzeile again points at the
        ' caller.
        Dim lfehlerstelleSave As Integer = csFehlerzeile
        csFehlerzeile = 6023122

        Dim i, j, k As Short

        Dim sFeldname As String = String.Empty
        Dim sFeldinhalt As String = String.Empty
        Dim sZeile As String = String.Empty
        Dim ysVerb(2) As String : Initialize(ysVerb, "")
        Dim ysProf As String = ""
        Dim ysVariante As String = ""

        ' Otherwise j stays 0 until a Flgbezug, InnenFlg or AussenFlg tag sets the column.
        If pyWas = 2 Then
            j = 1
        End If

        Do While Not EOF_C()
            'Daten lesen
            sZeile = Input_C()
            'Daten holen
            Call STDK_HoleDaten(sZeile, sFeldname, sFeldinhalt)

            'Daten zuordnen
            Select Case sFeldname
                Case "Flgbezug"
                    If sFeldinhalt = "1" Then
                        j = 2
                    Else
                        j = 1
                    End If
                Case "InnenFlg"
                    j = 1
                    ' With pbRahmen and a sash system whose general record has yWas 2, the inner
                    ' sash goes to column 3 and is kept apart from column 1.
                    If pbRahmen AndAlso SSKfsysa(SSKfsysv(SSKz.iFsysVar).iPtrAllg).yWas = 2 Then j = 3 '2. Flügel immer hinterlegen und abspeichern
                    ' i counts HauptprofilFormel tags within the current sash and restarts at each
                    ' sash marker.
                    i = 0
                Case "AussenFlg"
                    j = 2
                    i = 0
                Case "Lagebezug"
                    ' Applies to the entry created by the most recent Lage tag in column j.
                    ptRahmen(j, piAnz(j)).iLageBezug = Val(sFeldinhalt)
                Case "Lage"
                    piAnz(j) += 1
                    'Werte gehen waagerecht nach unten und dann senkrecht nach links:   2  1
                    '                                                                   3  4
                    If piAnz(j) > UBound(ptRahmen, 2) Then ReDim Preserve ptRahmen(3, piAnz(j)) : Initialize(ptRahmen)

                    ' The array grows only when the count passes the current upper bound of the
                    ' second dimension, while the first dimension is fixed at 0 to 3 for columns 1
                    ' to 3.
                    ptRahmen(j, piAnz(j)).yLage = Val(sFeldinhalt)
                    ptRahmen(j, piAnz(j)).yWas = pyWas
                    'Lagennummer
                    If pyWas = 0 Then
                        ' Position number: count the entries of column j up to and including the
                        ' new one that have yWas 0, and store it for position yLage. Example:
                        ' entries with yWas 0, 2, 0 and new yLage 3 give pyLage(j, 3) = 2.
                        Dim iAnz As Short = 0
                        If ptRahmen(j, piAnz(j)).yLage > 0 AndAlso ptRahmen(j, piAnz(j)).yLage <= 4 Then
                            For k = 1 To piAnz(j)
                                'wenn was =2 dann ist das eine Einlegeschablone
                                If ptRahmen(j, k).yWas = 0 Then iAnz += 1
                            Next
                            pyLage(j, ptRahmen(j, piAnz(j)).yLage) = iAnz
                        End If
                    End If
                Case "VerbLU", "VerbRO" 'also immer fake koordinaten aber irgendwo muss man aufhören
                    'der Fluegel bekommt eckverbindung
                    If sFeldname = "VerbLU" Then
                        ysVerb(1) = sFeldinhalt
                        If pyWas = 0 Then
                            'VerbundenAlle
                            If ptRahmen(j, piAnz(j)).yLage > 0 And ptRahmen(j, piAnz(j)).yLage <= 4 Then
                                ' Each position 1 to 4 owns two psVerb slots, LU at (lage-1)*2+1
                                ' and RO at lage*2, so position 3 uses slots 5 and 6.
                                psVerb(j, (ptRahmen(j, piAnz(j)).yLage - 1) * 2 + 1) = sFeldinhalt 'VerbundenAlleLU 
                            End If
                        Else 'oder der RahmenProfil 1*2
                            ' Outside pyWas 0 the connection text plus "/--" is resolved to a
                            ' corner pointer stored on the entry itself.
                            ptRahmen(j, piAnz(j)).yEckPtr(1) = STDK_Eckverb(False, ysVerb(1) & "/--")
                        End If
                    Else
                        ysVerb(2) = sFeldinhalt
                        If pyWas = 0 Then
                            If ptRahmen(j, piAnz(j)).yLage > 0 And ptRahmen(j, piAnz(j)).yLage <= 4 Then
                                psVerb(j, ptRahmen(j, piAnz(j)).yLage * 2) = sFeldinhalt 'VerbundenAlleRO 
                            End If
                        Else 'oder der RahmenProfil 2*3
                            ptRahmen(j, piAnz(j)).yEckPtr(2) = STDK_Eckverb(False, ysVerb(2) & "/--")

                        End If
                    End If
                Case "Profil"
                    ' Profil and Profilvariante are only cached here and take effect when a later
                    ' HauptProfil tag resolves them, so they must precede it in the input.
                    ysProf = sFeldinhalt
                Case "Profilvariante"
                    ysVariante = sFeldinhalt
                Case "HauptProfil"
                    ptRahmen(j, piAnz(j)).iStdPtr = STDK_Hauptprofil(ysProf, False, ysVariante)
                Case "HauptprofilFormel"
                    i += 1
                    ' The first formula after a sash marker is evaluated with ysVerb(1), the LU
                    ' connection, and the second with ysVerb(2), the RO connection.
                    With SSKhp(SSKhpv(ptRahmen(j, piAnz(j)).iStdPtr).iPtrHP)
                        STDK_HauptprofilFormel(.iPtrFormel, ysVerb(i), False, "", 0, 0, 0, 0, 0, 0, 0, "")
                    End With
                Case "Versatzmass" 'für diagonale Flgl (hier sind fake koordinaten möglich)
                    ptRahmen(j, piAnz(j)).eDiffAI = Val(sFeldinhalt)
                Case "Einlegerzeile"
                    'einlesebezeichnung
                    STDK_Fluegelsystem_Rahmen_Rahmenzeile(pbRahmen, 1.0, pyLage, psVerb, piAnz, ptRahmen)
                Case "/Rahmenzeile", "/Einlegerzeile"

                    Exit Do
            End Select
        Loop

        csFehlerzeile = lfehlerstelleSave
    End Sub

    ''' <summary>
    ''' Calls STDK_HauptprofilFormel with True and the profile's short name, then uses lPtr after
    ''' the call to select an SSKhpf record. Returns True only if lPtr is positive and that record
    ''' has yFormel above 0; if lPtr stays 0 the result is False.
    ''' </summary>
    Public Function STDK_FormelHauptprofilOk(ByVal piPtr As Integer, ByVal psVerb As String) As Boolean

        Const csSUB As String = "STDK_FormelHauptprofilOk"
        Dim lfehlerstelleSave As Integer = csFehlerzeile
        csFehlerzeile = 6023124

        Dim lPtr As Short

        STDK_FormelHauptprofilOk = False
        lPtr = 0

        With SSKhp(SSKhpv(piPtr).iPtrHP)

            STDK_HauptprofilFormel(.iPtrFormel, psVerb, True, .sKbez, lPtr, 0, 0, 0, 0, 0, 0, "")
            If lPtr > 0 Then
                If SSKhpf(lPtr).yFormel > 0 Then STDK_FormelHauptprofilOk = True
            End If

        End With

        csFehlerzeile = lfehlerstelleSave
    End Function

    ''' <summary>
    ''' Returns the SSKgll index of the glazing bead named psProf, appending a new entry from the
    ''' input when the name is unknown, or 0 if none was found or created. With pbServiceAufruf the
    ''' block is first requested through service code 12 and the service is closed after reading.
    ''' </summary>
    Public Function STDK_GlasLeiste(ByRef psProf As String, Optional ByRef pbServiceAufruf As Boolean = False, Optional ByRef piAusf As Short = 0) As Short

        Const csSUB As String = "STDK_GlasLeiste"
        Dim lfehlerstelleSave As Integer = csFehlerzeile
        csFehlerzeile = 6023126

        Dim i, lPtr As Short
        Dim lfehlerstgef, lsvon, lIdx As Short
        Dim lNewItem As Boolean

        'aus7
        Dim lsLogicUsys As String = String.Empty

        'aus8
        Dim lsFeldname As String = String.Empty
        Dim lsFeldinhalt As String = String.Empty
        Dim lsZeile As String = String.Empty

        STDK_GlasLeiste = 0
        ' A blank name in service mode returns 0 without reading input or opening the service.
        If RTrim(psProf) = String.Empty And pbServiceAufruf Then
            csFehlerzeile = lfehlerstelleSave
            Exit Function
        End If
        '-----------------------------------------------------------------------------------

        'aus7
        For i = 1 To SSKz.iGl
            ' Matching ignores case. A hit in service mode returns at once; otherwise lNewItem is
            ' set so the block that follows is read and discarded up to "/Glasleiste".
            If UCase(SSKgll(i).sKbez) = UCase(psProf) Then
                STDK_GlasLeiste = i
                If pbServiceAufruf Then
                    csFehlerzeile = lfehlerstelleSave

                    Exit Function
                End If
                lNewItem = True
                Exit For
            End If
        Next i

        'aus9
        'Call Event zum Bediener
        If pbServiceAufruf Then
            Dim xsAuftrag(1) As String : Initialize(xsAuftrag, "")

            Call STDK_ParameterHinzu(psProf, lPtr, xsAuftrag)
            Call STDK_Service_Open(12, 2, "", lPtr, xsAuftrag, lsLogicUsys, lfehlerstgef, 0, "", "")

            ' On a service error the error is recorded and the function returns 0 without reading
            ' the input.
            If lfehlerstgef <> 0 Then
                'Fehler im Bediener aufgetreten
                Call ALLG_FEHL_aufnehmen(2, 5011, 12, psProf, lfehlerstgef, False)
                csFehlerzeile = lfehlerstelleSave
                Exit Function
            End If
        End If

        Do While Not EOF_C()
            'aus8
            lsZeile = Input_C()
            Call STDK_HoleDaten(lsZeile, lsFeldname, lsFeldinhalt)

            'aus7
            If lNewItem Then
                If lsFeldname = "/Glasleiste" Then Exit Do
            Else
                'aus8
                Select Case lsFeldname
                    Case "Exist" 'Profil existiert
                        ' Exist "0" records error 104; the block is then skipped like a known item
                        ' and the result stays 0.
                        If lsFeldinhalt = "0" Then
                            Call ALLG_FEHL_aufnehmen(2, 5011, 12, psProf, 104, False)
                            If (xiProgramm = 1) And (xbLesenPos Or csanzeige > "") Then
                                'fehlermeld nur bei den manager weitergeben
                                Call ALLG_FEHL_aufnehmen(4, 5011, 12, psProf, 104, False)
                            End If

                            'aus7
                            lNewItem = True

                            Exit Select
                        End If
                        '-----------------------------------------------------------------------------------

                        SSKz.iGl = SSKz.iGl + 1
                        ReDim Preserve SSKgll(SSKz.iGl)
                        Initialize(SSKgll)

                        STDK_GlasLeiste = SSKz.iGl
                        lsvon = SSKz.iGl
                        'aus8
                    Case "Allg" 'allgemeine Daten einer Glasleiste
                        Call STDK_Glasleiste_Allg(lIdx)
                        ' A positive lIdx means the short name already existed and
                        ' STDK_Glasleiste_Allg has already dropped the appended slot. So the
                        ' result and psProf switch to the existing entry and the rest of the block
                        ' is skipped.
                        If lIdx > 0 Then
                            lNewItem = True
                            psProf = SSKgll(lIdx).sKbez
                            STDK_GlasLeiste = lIdx
                        Else
                            psProf = SSKgll(SSKz.iGl).sKbez
                        End If
                    Case "Verwendung"
                        Call STDK_Glasleiste_Verwendung()
                    Case "Masse"
                        Call STDK_Glasleiste_Masse()
                    Case "Formel"
                        ' Sections after Allg write into the last entry, SSKgll(SSKz.iGl), which
                        ' is the one appended by Exist.
                        With SSKgll(SSKz.iGl)
                            Call STDK_Glasleiste_Formel(.iPtrFormel)
                        End With
                    Case "Zusatzprofile" '-----------aus3
                        With SSKgll(SSKz.iGl)
                            Call STDK_ZusatzprofileZumProfil(.iZptr, SSKgll(SSKz.iGl).iZanz)
                        End With
                    Case "Zeiten"
                        'Liste mit Zeitberechnung - aus7
                        With SSKgll(SSKz.iGl)
                            Call STDK_Zeiten(.iTptr, SSKgll(SSKz.iGl).iTanz)
                        End With
                    Case "ListeAktiv"
                        Call STDK_ListeAktiv(3, lsvon, False, True, 0)
                    Case "/Glasleiste"
                        Exit Do
                End Select
            End If
        Loop

        'Event Bediener:Close
        If pbServiceAufruf Then Call STDK_Service_Close(lsLogicUsys)

        csFehlerzeile = lfehlerstelleSave
    End Function

    ''' <summary>
    ''' Reads the Allg block into the last SSKgll entry until "/Allg". piIdx returns 0 normally, or
    ''' the index of an earlier entry whose short name equals the Kbez read.
    ''' </summary>
    Public Sub STDK_Glasleiste_Allg(ByRef piIdx As Short)

        Const csSUB As String = "STDK_Glasleiste_Allg"
        Dim lfehlerstelleSave As Integer = csFehlerzeile
        csFehlerzeile = 6023128

        Dim i As Short

        Dim sFeldname As String = String.Empty
        Dim sFeldinhalt As String = String.Empty
        Dim sZeile As String = String.Empty

        piIdx = 0
        Do While Not EOF_C()
            sZeile = Input_C()
            Call STDK_HoleDaten(sZeile, sFeldname, sFeldinhalt)
            Select Case sFeldname
                Case "Aktiv"
                    'hier nicht auswerten
                    If sFeldinhalt = "0" Then
                        If xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And &H1) = 0 Then
                            'nicht verändern
                        End If
                    End If
                Case "Kbez"
                    ' Compares exactly, with case, against all entries before the last. On a match
                    ' the count drops by one, which drops the freshly appended slot while the
                    ' array keeps its size. The remaining Allg lines stay in the input for the
                    ' caller's skip mode.
                    For i = 1 To SSKz.iGl - 1
                        If SSKgll(i).sKbez = sFeldinhalt Then
                            SSKz.iGl = SSKz.iGl - 1
                            piIdx = i

                            csFehlerzeile = lfehlerstelleSave
                            Exit Sub
                        End If
                    Next i
                    SSKgll(SSKz.iGl).sKbez = sFeldinhalt
                Case "Bez"
                    SSKgll(SSKz.iGl).sBez = sFeldinhalt
                Case "Online"
                    SSKgll(SSKz.iGl).sOnline = sFeldinhalt
                Case "Kennung"
                    SSKgll(SSKz.iGl).sKennung = sFeldinhalt
                Case "TypNr"
                    SSKgll(SSKz.iGl).iTypNr = Val(sFeldinhalt)
                Case "BestKode"
                    SSKgll(SSKz.iGl).sBestellkode = sFeldinhalt
                Case "EanKode"
                    SSKgll(SSKz.iGl).sEankode = sFeldinhalt
                Case "SkizzenNr"
                    SSKgll(SSKz.iGl).sSkizze = sFeldinhalt
                Case "OptiKalk"
                    SSKgll(SSKz.iGl).iOptiKalk = Val(sFeldinhalt)
                Case "ProfGewKlasse" 'gibt es erst seit v5.0.1.5
                    ' Takes the first weight class whose key matches; without a match iPtrGewKl
                    ' keeps its prior value.
                    For i = 1 To SSAz.iGewicht
                        If SSAgewicht(i).sKey = sFeldinhalt Then SSKgll(SSKz.iGl).iPtrGewKl = i : Exit For
                    Next i
                Case "Drucktext1"
                    ' Drucktext1 and Drucktext2 are stored at array indices 0 and 1.
                    SSKgll(SSKz.iGl).sDruckText(0) = sFeldinhalt
                Case "Drucktext2"
                    SSKgll(SSKz.iGl).sDruckText(1) = sFeldinhalt
                Case "/Allg"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = lfehlerstelleSave
    End Sub

End Module
