' Reads tagged, nested product data for frame systems, fitting lines, support systems and main
' profiles into caller-owned arrays. Every reader pulls lines from one shared stream through EOF_C
' and Input_C, and STDK_HoleDaten splits each line into a tag and a value. A nested reader
' consumes lines up to its own closing tag and then returns, so the parent loop resumes right
' after that block. The three top-level readers open a service first and close it afterwards.
' Counts are passed ByRef and arrays grow with ReDim Preserve, so a new entry lands at index
' count+1 and slot 0 stays unused when counting starts at zero.
Imports System.Runtime.InteropServices
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n


#Region "Methodendeklarationen"

    ''' <summary>
    ''' Reads one F1zeile block from the stream that is already positioned, because this reader
    ''' opens nothing itself. Hersteller and Kbez values are only remembered. Each zul line then
    ''' appends one entry that takes the remembered values, so several zul lines share the same
    ''' Hersteller and Kbez. A zul line that comes before those tags gets empty strings.
    ''' </summary>
    Public Sub STDK_F1Beschlag_F1zeile(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)
        ' Saves the caller's csFehlerzeile and sets this reader's own code. It is restored on
        ' exit, so after a nested call returns, the global again shows the caller's code.
        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023054

        Dim sSonder As String = String.Empty
        Dim sBez As String = String.Empty
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "Hersteller"
                    sSonder = sWert
                Case "Kbez"
                    sBez = sWert
                ' Appends at piAnzS+1: with piAnzS = 2 on entry, the array is resized to bound 3
                ' and entry 3 receives the data.
                Case "zul"
                    piAnzS = piAnzS + 1
                    ReDim Preserve ptDaten(piAnzS)
                    Utility.Initialize(ptDaten)

                    ptDaten(piAnzS).sSonder = sSonder
                    ptDaten(piAnzS).sBez = sBez
                    ptDaten(piAnzS).sKbez = sWert
                ' The closing tag ends this block; any other tag is ignored.
                Case "/F1zeile"
                    Exit Do
                Case Else

            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub


    'F1EvSysteme: Liest die zu "EvSysteme" gehoerenden Daten ein *********

    Public Sub STDK_F1EvSysteme(ByRef pbNurAktiv As Boolean,
                                ByRef piAnzS As Short,
                                ByRef ptEvSys() As F1KunstDaten,
                                ByRef piAnzT As Short,
                                ByRef ptEvTeil() As F1KunstEvTeil)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023056


        Dim iFehler As Short
        Dim iFehler2 As Short
        Dim iOption As Short
        Dim sErg As String = String.Empty
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Dim sParam(1) As String

        ' Flag 512 is added only when only active systems are wanted. With it the open option
        ' becomes 770, without it 258.
        If pbNurAktiv Then
            iOption = 512
        Else
            iOption = 0
        End If

        Utility.Initialize(sParam, String.Empty)
        STDK_Service_Open(32, CShort(258 + iOption), String.Empty, iFehler2, sParam, sErg, iFehler, 0, String.Empty, String.Empty)
        ' Any nonzero error short counts as True. The error is logged once, and a second time
        ' under code 4 for program 1 while positions are being read. The method then restores the
        ' error code and returns without reading or closing.
        If iFehler Then
            ALLG_FEHL_aufnehmen(2, 1005, 12, String.Empty, iFehler, False)
            If (xiProgramm = 1 And xbLesenPos) _
            Then ALLG_FEHL_aufnehmen(4, 1005, 12, String.Empty, iFehler, False)
            csFehlerzeile = iAltFz
            Exit Sub
        End If

        ' Each F1zeile appends one system record and hands the rest of that block to the line
        ' reader, which stops at /F1zeile. Tags outside such blocks are skipped.
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "F1zeile"
                    piAnzS = piAnzS + 1
                    ReDim Preserve ptEvSys(piAnzS)
                    Utility.Initialize(ptEvSys)
                    STDK_F1EvSysteme_F1zeile(piAnzS, ptEvSys, piAnzT, ptEvTeil)
            End Select
        Loop

        'Schließen der Datei
        STDK_Service_Close(sErg)

        ' Restored only after the service has been closed, on the normal path.
        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Fills the system record at index piAnzS, which the caller has just appended, until /F1zeile.
    ''' Its Tabelle block adds part rows to ptEvTeil.
    ''' </summary>
    Public Sub STDK_F1EvSysteme_F1zeile(ByRef piAnzS As Short,
                                        ByRef ptEvSys() As F1KunstDaten,
                                        ByRef piAnzT As Short,
                                        ByRef ptEvTeil() As F1KunstEvTeil)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023058


        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "Kbez"
                    ptEvSys(piAnzS).sKbez = sWert
                Case "Bez"
                    ' The user setting bDrucktexteF1 decides whether Bez or Drucktext supplies
                    ' sBez; the other tag is ignored whatever order they come in.
                    If Not gtBenutzer.bDrucktexteF1 Then _
                        ptEvSys(piAnzS).sBez = sWert
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 Then _
                        ptEvSys(piAnzS).sBez = sWert
                Case "Lage"
                    ' The stored value is 3 minus the number read, so Lage 1 gives 2 and Lage 3
                    ' gives 0.
                    ptEvSys(piAnzS).yLageVerw = CByte(3 - StringTools.Val(sWert))
                Case "Aktiv"
                    ' Only the exact text "1" sets bAktiv; any other value, including "true",
                    ' clears it.
                    ptEvSys(piAnzS).bAktiv = sWert = "1"
                Case "Tabelle"
                    ' iPtr is the index the first table row will take in ptEvTeil and iAnz counts
                    ' the rows. Rows iPtr to iPtr+iAnz-1 therefore belong to this system. With 4
                    ' parts already read, iPtr is 5.
                    ptEvSys(piAnzS).iAnz = 0
                    ptEvSys(piAnzS).iPtr = piAnzT + 1
                    STDK_F1EvSysteme_F1zeile_Tabelle(piAnzS, ptEvSys, piAnzT, ptEvTeil)
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Reads one Tabelle block. Each Tabellenzeile appends a part row and raises the current
    ''' system's row count, until /Tabelle.
    ''' </summary>
    Public Sub STDK_F1EvSysteme_F1zeile_Tabelle(ByRef piAnzS As Short,
                                                ByRef ptEvSys() As F1KunstDaten,
                                                ByRef piAnzT As Short,
                                                ByRef ptEvTeil() As F1KunstEvTeil)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023060


        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "Tabellenzeile"
                    ptEvSys(piAnzS).iAnz = ptEvSys(piAnzS).iAnz + 1
                    piAnzT = piAnzT + 1
                    ' Grows the shared part array by one, so piAnzT always equals its upper bound.
                    ReDim Preserve ptEvTeil(piAnzT)
                    Utility.Initialize(ptEvTeil)
                    STDK_F1EvSysteme_F1zeile_Tabelle_Tabellenzeile(piAnzS, ptEvSys, piAnzT, ptEvTeil)
                Case "/Tabelle"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Fills the part row at piAnzT from Profilbreite and Auswertung until /Tabellenzeile. A tag
    ''' that is missing leaves that field as it was set before.
    ''' </summary>
    Public Sub STDK_F1EvSysteme_F1zeile_Tabelle_Tabellenzeile(ByRef piAnzS As Short,
                                                              ByRef ptEvSys() As F1KunstDaten,
                                                              ByRef piAnzT As Short,
                                                              ByRef ptEvTeil() As F1KunstEvTeil)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023062


        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "Profilbreite"
                    ptEvTeil(piAnzT).eBreite = CSng(StringTools.Val(sWert))
                Case "Auswertung"
                    ptEvTeil(piAnzT).yWoher = CByte(StringTools.Val(sWert))
                Case "/Tabellenzeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Opens service 31 with option 2 for the given psVerbund and reads every F1zeile block into
    ''' ptSys. It logs error code 1002 the same way the system reader does.
    ''' </summary>
    Public Sub STDK_F1FlgSysteme(ByRef psVerbund As String,
                                 ByRef piAnzS As Short,
                                 ByRef ptSys() As F1KunstDaten)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023064


        Dim iFehler As Short
        Dim iFehler2 As Short
        Dim iFehler3 As Short
        Dim sErg As String = String.Empty
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Dim sParam(1) As String

        Utility.Initialize(sParam, String.Empty)
        STDK_Service_Open(31, 2, psVerbund, iFehler2, sParam, sErg, iFehler, 0, String.Empty, String.Empty)
        If iFehler Then
            ALLG_FEHL_aufnehmen(2, 1002, 12, String.Empty, iFehler, False)
            If (xiProgramm = 1 And xbLesenPos) _
            Then ALLG_FEHL_aufnehmen(4, 1002, 12, String.Empty, iFehler, False)
            csFehlerzeile = iAltFz
            Exit Sub
        End If

        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "F1zeile"
                    ' Numbers the blocks 1, 2, 3 in stream order. The number is passed on as the
                    ' folder id that entries of this block get in iOrdner.
                    iFehler3 = iFehler3 + 1
                    STDK_F1FlgSysteme_F1zeile(piAnzS, ptSys, iFehler3)
            End Select
        Loop

        'Schließen der Datei
        STDK_Service_Close(sErg)

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Reads one block and builds a folder structure. A Kbez outside Variante adds a plain entry.
    ''' The first Variante turns the last plain entry into an open folder, and each Kbez inside
    ''' Variante adds a child. Example: with 5 entries, Kbez A gives entry 6, then Variante, Kbez A1
    ''' and Kbez A2 give entries 7 and 8. After /Variante, entry 6 holds iVon 7 and iBis 8.
    ''' </summary>
    Public Sub STDK_F1FlgSysteme_F1zeile(ByRef piAnzS As Short,
                                         ByRef ptSys() As F1KunstDaten,
                                         ByVal piOrdner As Short)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023066


        Dim i As Short
        Dim iOrdner As Short
        Dim iOrdnerAkt As Short
        Dim bVariante As Boolean
        Dim bOrdner As Boolean
        Dim bGewaehlt As Boolean
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        bOrdner = True
        bGewaehlt = False
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            ' Once a duplicate has been found, every remaining line up to /F1zeile is skipped,
            ' including later Kbez and text lines.
            If bGewaehlt Then
                If sTyp = "/F1zeile" _
                Then Exit Do
                Continue Do
            End If
            Select Case sTyp
                Case "Kbez"
                    ' A Kbez already in the list is treated as a duplicate only when the material
                    ' is aluminium or plastics. For other materials the same Kbez is appended
                    ' again.
                    For i = 1 To piAnzS
                        If ptSys(i).sKbez = sWert _
                        AndAlso CSaftmerk.material.IsAluminumOrPlastics Then
                            bGewaehlt = True
                            Exit For
                        End If
                    Next
                    If bGewaehlt Then Continue Do

                    piAnzS = piAnzS + 1
                    ReDim Preserve ptSys(piAnzS)
                    Utility.Initialize(ptSys)
                    ' Children take the block number as iOrdner. A plain entry resets iOrdnerAkt
                    ' to 0 and becomes the folder candidate, so a following Variante attaches to
                    ' this entry.
                    If bVariante Then
                        ptSys(piAnzS).iOrdner = piOrdner
                    Else
                        iOrdnerAkt = 0
                        iOrdner = piAnzS
                        bOrdner = True
                    End If
                    ' iWas is 0 for plain entries and folders and 1 for children.
                    ptSys(piAnzS).iWas = iOrdnerAkt
                    ptSys(piAnzS).sKbez = sWert
                Case "Variante"
                    ' Only the first Variante after a plain entry converts it into a folder. Later
                    ' Variante groups in the same block only extend iBis.
                    If bOrdner Then
                        ptSys(iOrdner).iVon = piAnzS + 1
                        ptSys(iOrdner).iWas = 0
                        ptSys(iOrdner).iOrdner = piOrdner
                        ptSys(iOrdner).bOffen = True
                        bOrdner = False
                    End If
                    bVariante = True
                    iOrdnerAkt = 1
                Case "/Variante"
                    ' Set at each closing tag to the last index so far, so with several groups
                    ' iBis ends at the last child.
                    ptSys(iOrdner).iBis = piAnzS
                    bVariante = False
                Case "Bez"
                    If Not gtBenutzer.bDrucktexteF1 _
                    Then ptSys(piAnzS).sBez = sWert
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 _
                    Then ptSys(piAnzS).sBez = sWert
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Opens service 34 for the key piKenn. Option 1026 is used, or 132098 when the material is Alu
    ''' Plus. Every F1zeile block is then read into the profile, active-list, span and assembly
    ''' arrays, and code 2001 is logged on failure.
    ''' </summary>
    Public Sub STDK_F1Hauptprofil(ByRef piKenn As Short,
                                  ByRef piAnzS As Short,
                                  ByRef ptDaten() As F1KunstDaten,
                                  ByRef piAnzA As Short,
                                  ByRef psAktiv() As String,
                                  ByRef piAnzStzW As Integer,
                                  ByRef ptStzW() As F1Stuetzweiten,
                                  ByRef piAnzBgrpProf As Integer,
                                  ByRef ptBgrpProf() As F1Baugruppenprofil)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023068


        Dim iOffset As Integer
        Dim iFehler As Short
        Dim iFehler2 As Short
        Dim iFehler3 As Short
        Dim sErg As String = String.Empty
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        Dim sParam(1) As String

        Utility.Initialize(sParam, String.Empty)
        If CSaftmerk.material.IsAluPlus Then
            iOffset = 131072 + 2 + 1024
        Else
            iOffset = 2 + 1024
        End If

        STDK_Service_Open(34, iOffset, String.Empty, iFehler2, sParam, sErg, iFehler, piKenn, String.Empty, String.Empty)
        If iFehler Then
            ALLG_FEHL_aufnehmen(2, 2001, 12, String.Empty, iFehler, False)
            If (xiProgramm = 1 And xbLesenPos) _
            Then ALLG_FEHL_aufnehmen(4, 2001, 12, String.Empty, iFehler, False)
            csFehlerzeile = iAltFz
            Exit Sub
        End If

        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "F1zeile"
                    ' The block counter is the folder id for every entry created in that block.
                    iFehler3 = iFehler3 + 1
                    STDK_F1Hauptprofil_F1zeile(piAnzS, ptDaten, piAnzA, psAktiv, piAnzStzW, ptStzW, piAnzBgrpProf, ptBgrpProf, iFehler3)
            End Select
        Loop

        STDK_Service_Close(sErg)

        csFehlerzeile = iAltFz
    End Sub

    ''' <summary>
    ''' Builds folder and child entries the way the fitting reader does, but without a duplicate
    ''' check, and top-level entries get iWas 2 instead of 0. It also attaches span rows and
    ''' delegates assembly profiles, usage and the active list to other readers.
    ''' </summary>
    Public Sub STDK_F1Hauptprofil_F1zeile(ByRef piAnzS As Short,
                                          ByRef ptDaten() As F1KunstDaten,
                                          ByRef piAnzA As Short,
                                          ByRef psAktiv() As String,
                                          ByRef piAnzStzW As Integer,
                                          ByRef ptStzW() As F1Stuetzweiten,
                                          ByRef piAnzBgrpProf As Integer,
                                          ByRef ptBgrpProf() As F1Baugruppenprofil,
                                          ByVal piOrdner As Short)

        Dim iAltFz As Integer = csFehlerzeile
        csFehlerzeile = 6023070


        Dim i As Integer
        Dim iMax As Short
        Dim iAnz As Short
        Dim iOrdner As Short
        Dim iOrdnerAkt As Short
        Dim bVariante As Boolean
        Dim bOrdner As Boolean
        Dim bStuetzweite As Boolean
        Dim sAktiv() As String
        Dim sStzW() As String
        Dim sAktivZeile As String = String.Empty
        Dim sStzWZeile As String = String.Empty
        Dim sTyp As String = String.Empty
        Dim sInhalt As String = String.Empty
        Dim sWert As String = String.Empty
        bOrdner = True
        bStuetzweite = False
        Do While Not EOF_C()
            sInhalt = Input_C()
            STDK_HoleDaten(sInhalt, sTyp, sWert)
            Select Case sTyp
                Case "Kbez"
                    piAnzS = piAnzS + 1
                    ReDim Preserve ptDaten(piAnzS)
                    Utility.Initialize(ptDaten)
                    ' bIxOk starts True for every profile entry created here.
                    ptDaten(piAnzS).bIxOk = True
                    If bVariante Then
                        ptDaten(piAnzS).iOrdner = piOrdner
                    Else
                        iOrdnerAkt = 2
                        iOrdner = piAnzS
                        bOrdner = True
                    End If
                    ptDaten(piAnzS).iWas = iOrdnerAkt
                    ptDaten(piAnzS).sKbez = sWert
                Case "Variante"
                    If bOrdner Then
                        ptDaten(iOrdner).iVon = piAnzS + 1
                        ptDaten(iOrdner).iWas = 0
                        ptDaten(iOrdner).iOrdner = piOrdner
                        ptDaten(iOrdner).bOffen = True
                        bOrdner = False
                    End If
                    bVariante = True
                    iOrdnerAkt = 1
                Case "/Variante"
                    ptDaten(iOrdner).iBis = piAnzS
                    bVariante = False
                    ' Span rows are built only if a Stuetzweiten tag came earlier in this block.
                    ' The flag is never reset, so later variant groups in the block reuse the last
                    ' remembered lines.
                    If Not bStuetzweite Then Continue Do
                    ' The pipe lines are expected to start and end with a delimiter. "|1000|1500|"
                    ' splits into four fields, upper bound 3, so iMax is 2 and fields 1 and 2 are
                    ' used.
                    sAktiv = Split(sAktivZeile, "|")
                    iMax = UBound(sAktiv) - 1
                    sStzW = Split(sStzWZeile, "|")
                    iAnz = UBound(sStzW) - 1
                    If iMax > 0 Then
                        ' Rows are added only when both lines hold the same number of values. On a
                        ' mismatch, or on a line with fewer than one value, nothing is stored.
                        If iMax = iAnz Then
                            ' The rows attach to the newest entry, the last child of the group,
                            ' not to the folder. With 10 rows already stored and iMax 2, they take
                            ' slots 11 and 12.
                            ptDaten(piAnzS).iPtrStzW = piAnzStzW + 1
                            ptDaten(piAnzS).iAnzStzW = iMax
                            piAnzStzW = piAnzStzW + iMax
                            ReDim Preserve ptStzW(piAnzStzW)
                            Utility.Initialize(ptStzW)
                            ' Each row pairs the length from the Stuetzweiten line with the value
                            ' at the same position in the IxWerte line.
                            For i = 1 To iMax
                                ptStzW(ptDaten(piAnzS).iPtrStzW + i - 1).iLg = CInt(StringTools.Val(sAktiv(i)))
                                ptStzW(ptDaten(piAnzS).iPtrStzW + i - 1).eIx = CSng(StringTools.Val(sStzW(i)))
                            Next i
                        End If
                    End If
                Case "Hauptprofil"
                    ' Only the first Hauptprofil tag of an entry sets the start index. Later tags
                    ' keep that start, so the entry's assembly profiles begin at the first slot
                    ' reserved for it.
                    If ptDaten(piAnzS).iPtrBgrp = 0 Then _
                        ptDaten(piAnzS).iPtrBgrp = piAnzBgrpProf + 1
                    STDK_F1Hauptprofil_F1zeile_BgrpProfil(piAnzS, ptDaten, piAnzStzW, ptStzW, piAnzBgrpProf, ptBgrpProf)
                Case "Bez"
                    If Not gtBenutzer.bDrucktexteF1 _
                    Then ptDaten(piAnzS).sBez = sWert
                Case "Stuetzweiten"
                    bStuetzweite = True
                    sAktivZeile = sWert
                Case "IxWerte"
                    sStzWZeile = sWert
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 _
                    Then ptDaten(piAnzS).sBez = sWert
                Case "Kennung"
                    ptDaten(piAnzS).sSonder = sWert
                Case "Verwendung"
                    Call STDK_F1Hauptprofil_F1zeile_Verwendung(piAnzS, ptDaten)
                Case "ListeAktiv"
                    ptDaten(piAnzS).iAnz = 0
                    ' iPtr is the next free index in psAktiv and iAnz starts from zero before the
                    ' list reader is called for this entry.
                    ptDaten(piAnzS).iPtr = piAnzA + 1
                    STDK_F1zeile_ListeAktiv(piAnzS, ptDaten, piAnzA, psAktiv)
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iAltFz
    End Sub
#End Region


End Module
