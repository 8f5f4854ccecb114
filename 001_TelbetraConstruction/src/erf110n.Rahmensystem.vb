' Builds the in-memory tables for frame systems from records returned by a service query. The main
' function, STDK_Rahmensystem, first returns an already loaded variant if there is one. Otherwise
' it opens the service with the system, and for AluPlus material also the variant, as parameters.
' It then reads the result lines through EOF_C/Input_C. Each section is handed to a nested reader
' that takes lines from the same stream until its own closing tag, then returns control to the
' outer loop. The readers share the counters in SSKz and always write to the newest general entry
' (SSKz.iRsys), variant (SSKz.iRsysVar) and profile row (SSKz.iBsysProf). Every routine saves
' csFehlerzeile, sets its own marker value and restores the caller's value on every exit path.
Option Strict Off
Option Explicit On
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n

    ' xsystem_RahmenAutoZulaessigkeit.MTrahmen.vb

    '**********************************************************************************
    '
    ' Funktion  : automatische Zulässigkeiten werden aufgebaut
    ' Benötigt  : pbZulaessig,pyWas,piPtrWas,lIDX
    ' Parameter :
    ' Ändern    : -
    ' Ergibt    : -
    '
    '**********************************************************************************
    Public Sub STDK_ListeAktiv_Hinzu(ByRef pbZulaessig As Boolean, ByRef pyWas As Byte, ByRef piPtrWas As Short, ByRef piIdx As Short)
        Dim pvError As Integer
        Dim iIDXa As Short

        ' The caller's marker is kept in pvError so that the label below can restore it, including
        ' on the early exit through GoTo.
        pvError = csFehlerzeile
        csFehlerzeile = 6023154

        ' Only entries 1 to SSKz.iZul are compared, and slot 0 is never used. When SSKz.iZul is 0
        ' the loop does not run and the entry is always added.
        For iIDXa = 1 To SSKz.iZul 'gleicher Eintrag vorhanden
            With SSKzul(iIDXa)
                ' The duplicate test compares only the two pointer/kind pairs and ignores
                ' pbZulaessig. If the same combination is added again with a different flag, the
                ' flag stored first stays in place.
                If .iPtrWas = piPtrWas And .iPtrWo = SSKzultestWo(piIdx).iPtrWo And _
                .yWas = pyWas And .yWo = SSKzultestWo(piIdx).yWo Then
                    GoTo Exit_STDK_ListeAktiv_Hinzu
                End If
            End With
        Next iIDXa

        ' The counter is raised before the ReDim, so the new entry is at index SSKz.iZul and the
        ' array bounds always match the count.
        SSKz.iZul = SSKz.iZul + 1 'Speicherplatz schaffen
        'UPGRADE_WARNING: Das Array SSKzul wurde auf [0 To SSKz.iZul] festgelegt.
        ReDim Preserve SSKzul(SSKz.iZul)
        Initialize(SSKzul)

        With SSKzul(SSKz.iZul)
            ' Eintrag erzeugen
            .iPtrWas = piPtrWas
            ' The location half of the entry comes from SSKzultestWo(piIdx), so piIdx must be a
            ' valid index into that array.
            .iPtrWo = SSKzultestWo(piIdx).iPtrWo
            .yWas = pyWas
            .yWo = SSKzultestWo(piIdx).yWo
            .bZulaessig = pbZulaessig
        End With

Exit_STDK_ListeAktiv_Hinzu:
        csFehlerzeile = pvError
    End Sub


    '**********************************************************************************
    ' Elementparameter aufnehmen
    '
    ' Funktion  : Übergebener Parameter wird in Array aufgenommen und Anzahl wird erhöht
    ' Benötigt  : psParam  -  zu speichernder Parameter
    '             piAnzPara  -  Anzahl der bis dahin gespeicherten Parameter
    '             psPara  -  Array, in dem die Parameter gespeichert werden
    ' Parameter :
    ' Ändern    : piAnzPara  -  Anzahl der bis dahin gespeicherten Parameter
    '             psPara  - jetzt um einen Parameter erweitertes Array
    ' Ergibt    : -
    '
    '**********************************************************************************

    Public Sub STDK_ParameterHinzu(ByRef psParam As String, ByRef piAnzPara As Short, ByRef psPara() As String)
        Dim pvError As Integer

        pvError = csFehlerzeile
        csFehlerzeile = 6023164

        ' The count and the array grow together. Starting from a count of 0, the first call gives
        ' an array of 0 to 1 with the value at index 1, so slot 0 stays unused.
        piAnzPara = piAnzPara + 1
        ReDim Preserve psPara(piAnzPara)
        Initialize(psPara, String.Empty)
        ' The value is stored trimmed, so leading and trailing blanks never reach the service
        ' parameters.
        psPara(piAnzPara) = Trim(psParam)

        csFehlerzeile = pvError
    End Sub


    '**********************************************************************************
    ' Rahmen-System in Tabelle laden
    '
    ' Funktion  : Rahmen-System und -varianten in Tabelle laden
    ' Benötigt  : psSystem  - System, das gesucht werden soll
    '             psVariante  - Rahmen-Variante (Default: "")
    ' Parameter : pbSystemUmsetzenBeiSpiegelPostion  - falls =true, werden die Systeme bei Spiegelposition vertauscht
    ' Ändern    : -
    ' Ergibt    : Sytem- oder Variantennummer,
    '
    '**********************************************************************************
    Public Function STDK_Rahmensystem(ByRef psSystem As String, Optional ByVal pbSystemUmsetzenBeiSpiegelPostion As Boolean = False, Optional ByVal pbPlausi As Boolean = False, Optional ByVal psVariante As String = "") As Short
        Dim pvError As Integer
        Dim iIDX As Short
        Dim iOffset As Integer
        Dim iIDXallg As Short
        Dim bNeueAllgeinheit As Boolean
        Dim iAnzPara As Short
        Dim sParra() As String
        Dim iServiceFehler As Short
        Dim bFehl5 As Boolean

        pvError = csFehlerzeile
        csFehlerzeile = 6023166

        Dim sHandle As String = String.Empty
        Dim sAbschnitt As String = String.Empty
        Dim sZeile As String = String.Empty
        Dim sSatzart As String = String.Empty

        ' An empty or blank variant name falls back to the system name. For materials with one
        ' variant per system, the variant name then equals the system name.
        psVariante = Trim(psVariante)
        If psVariante = "" Then
            psVariante = psSystem
        End If

        With SSKz
            For iIDX = 1 To .iRsysVar
                With SSKrsysv(iIDX)
                    ' The match is case-insensitive and also requires the same SSAz.iAktEgBl. The
                    ' same system and variant therefore get a separate entry for each value of
                    ' that pointer, and a repeated call with the same values returns the cached
                    ' index without querying the service.
                    If UCase(.sKbez) = UCase(psVariante) And UCase(.sSystem) = UCase(psSystem) And _
                       .iPtrEgBl = SSAz.iAktEgBl Then

                        STDK_Rahmensystem = iIDX
                        csFehlerzeile = pvError
                        Exit Function
                    End If
                End With
            Next
        End With


        'Allgemeinheit suchen
        With SSKz
            ' If a general entry with this system name already exists, its index is reused. The
            ' flag is then passed to STDK_Rahmensystem_Allg so that the general fields are not
            ' read again.
            For iIDX = 1 To .iRsys
                With SSKrsysa(iIDX)
                    If UCase(.sKbez) = UCase(psSystem) Then
                        'Allgemeinheit vorhanden
                        iIDXallg = iIDX
                        bNeueAllgeinheit = True
                        Exit For
                    End If
                End With
            Next iIDX
        End With

        ' The result stays 0 unless an "Exist" record with a value other than "0" creates a
        ' variant. A service error or an unknown system therefore returns 0.
        STDK_Rahmensystem = 0

        ReDim sParra(1) 'Initialisierung
        Initialize(sParra, String.Empty)


        ' +++ 1. Parameter:
        STDK_ParameterHinzu(psSystem, iAnzPara, sParra)

        ' AluPlus queries by system and variant and uses its own offset. Other materials query by
        ' system alone.
        If CSaftmerk.material.IsAluPlus Then
            ' 2. Parameter:
            STDK_ParameterHinzu(psVariante, iAnzPara, sParra)
            iOffset = 163851
        Else
            iOffset = 75
        End If

        STDK_Service_Open(2, iOffset, String.Empty, iAnzPara, sParra, sHandle, iServiceFehler, 0, "", "")

        ' On a service error the error is recorded against the variant name and the function
        ' returns 0. In that case the close, mirror and assembly-profile steps below are not
        ' reached.
        If iServiceFehler <> 0 Then
            ALLG_FEHL_aufnehmen(2, 1001, 12, psVariante, iServiceFehler, False)
            csFehlerzeile = pvError
            Exit Function
        End If

        'Service
        ' >>>  Rahmen-System in Tabelle laden

        'Satz lesen, der innerhalb der Parameterliste steht und aufbereiten
        While Not EOF_C
            ' Lines are still taken after a failure so the loop can run to the end of the stream.
            ' Once bFehl5 is set, each remaining line is discarded.
            sZeile = Input_C

            If Not bFehl5 Then ' Fehler in Pruefung aufgetreten
                STDK_HoleDaten(sZeile, sAbschnitt, sSatzart)

                Select Case sAbschnitt
                    ' +++ Satz 'System' aufnehmen
                    Case "Exist" ' was ist was?
                        ' A value of "0" means the service does not know the system. The error is
                        ' recorded with code 500 in plausibility mode and with code 1001
                        ' otherwise.
                        If sSatzart = "0" Then
                            'System existiert nicht
                            'System in Liste aufnehmen
                            If pbPlausi = True Then
                                ALLG_FEHL_aufnehmen(2, 500, 12, psVariante, 104, False)
                            Else
                                ALLG_FEHL_aufnehmen(2, 1001, 12, psVariante, 104, False)
                                'Fehlerzeile für Programmaufrufe: BM-Prüfung
                                If xiProgramm = 1 And xbLesenPos = True Then
                                    ' For program 1 while positions are being read, the same error
                                    ' is recorded a second time with first argument 4.
                                    ALLG_FEHL_aufnehmen(4, 1001, 12, psVariante, 104, False)
                                End If
                            End If
                            bFehl5 = True
                        Else
                            ' A general entry is created only when the search above found none.
                            ' mtAutoZulSys is then pointed at the new entry, with kind 1.
                            If iIDXallg = 0 Then
                                SSKz.iRsys = SSKz.iRsys + 1 'Speicherplatz schaffen
                                'UPGRADE_WARNING: Das Array SSKrsysa wurde auf [1 To SSKz.iRsys] festgelegt.
                                ReDim Preserve SSKrsysa(SSKz.iRsys)
                                Initialize(SSKrsysa)

                                mtAutoZulSys.iPtrWo = SSKz.iRsys
                                mtAutoZulSys.yWo = 1

                                iIDXallg = SSKz.iRsys
                            End If


                            '  Variante neu hinzu
                            SSKz.iRsysVar = SSKz.iRsysVar + 1 ' Platz fuer eine Variante schaffen
                            'UPGRADE_WARNING: Das Array SSKrsysv wurde auf [1 To SSKz.iRsysVar] festgelegt.
                            ReDim Preserve SSKrsysv(SSKz.iRsysVar)
                            Initialize(SSKrsysv)

                            With SSKrsysv(SSKz.iRsysVar)
                                .sKbez = psVariante
                                .sSystem = psSystem
                                .iPtrEgBl = SSAz.iAktEgBl
                                ' iProfV is the index the next profile row will get. Together with
                                ' iProfB, which is set after the loop, it marks the range of
                                ' SSKrsysp rows read for this variant. For example, with 10 rows
                                ' already loaded and 4 rows added, the range is 11 to 14.
                                .iProfV = SSKz.iBsysProf + 1
                                .iPtrAllg = iIDXallg
                            End With
                            ' The function result is the index of the new variant in SSKrsysv.
                            STDK_Rahmensystem = SSKz.iRsysVar
                        End If

                        ' Satz Allgemeines
                    Case "Allg"
                        ' True here means the general entry already existed, so only the
                        ' variant-specific text lines in this section are taken.
                        STDK_Rahmensystem_Allg(bNeueAllgeinheit)

                    Case "Rahmen"
                        STDK_Rahmensystem_Rahmen()
                        ' Kämpfer
                    Case "Kaempfer"
                        ' The factor and summand set which slots of yEckPtrPR the connection lines
                        ' fill. Kaempfer (1,1) uses slots 1, 2, 3 and so on. Pfosten (2,2) uses
                        ' the even slots 2, 4, 6. Riegel (2,1) uses the odd slots 1, 3, 5.
                        STDK_Rahmensystem_Kaempfer(1, 1)

                    Case "Pfosten"
                        STDK_Rahmensystem_Kaempfer(2, 2)

                    Case "Riegel"
                        STDK_Rahmensystem_Kaempfer(2, 1)

                    Case "Zusatzprofile"
                        ' Additional profiles are attached to the newest variant, through its
                        ' iZptr and iZanz fields.
                        With SSKrsysv(SSKz.iRsysVar)
                            STDK_ZusatzprofileZumObjekt(.iZptr, .iZanz)
                        End With
                End Select
            End If
        End While

        ' iProfB closes the profile range only when no error occurred. After a failure, the range
        ' of the newest variant is left as it was.
        If Not bFehl5 Then
            'Systemdaten annehmen
            SSKrsysv(SSKz.iRsysVar).iProfB = SSKz.iBsysProf
        End If

        ' The service is closed only after all nested readers have consumed their lines from the
        ' stream.
        STDK_Service_Close(sHandle)

        ' Mirror position swapping runs only on request and only after the new variant has been
        ' stored.
        If pbSystemUmsetzenBeiSpiegelPostion Then
            STD_UmsetzenSystemeBeiSpiegelPosition(False)
        End If

        ' nachdem kompletter Satzschatten (Baugruppenprfil) gelesen wurde (hier im Rahmensystem),
        ' das Lesen der Baugruppen anstossen
        STDK_BaugruppenprofileLesen()


Exit_STDK_Rahmensystem:
        csFehlerzeile = pvError
    End Function 'STDK_Rahmensystem

    ''' <summary>
    ''' Reads the "Allg" section up to "/Allg" into the newest general entry and the newest variant.
    ''' With pbUeberlesen, only Drucktext1, Drucktext2 and BezVariante are applied. Every other line
    ''' is skipped because the general fields would otherwise be written into SSKrsysa(SSKz.iRsys),
    ''' the last general entry, rather than the existing one.
    ''' </summary>
    Public Sub STDK_Rahmensystem_Allg(ByVal pbUeberlesen As Boolean)
        Dim pvError As Integer
        Dim bOK As Boolean


        Dim sAbschnitt As String
        Dim sZeile As String
        Dim sParra As String


        pvError = csFehlerzeile
        csFehlerzeile = 6023168

        sAbschnitt = String.Empty : sZeile = String.Empty : sParra = String.Empty
        bOK = False

        While Not EOF_C
            sZeile = Input_C

            STDK_HoleDaten(sZeile, sAbschnitt, sParra)

            ' bOK is reset on every line only when pbUeberlesen is true. When pbUeberlesen is
            ' false, bOK stays False and every line is processed.
            If pbUeberlesen Then
                ' um nicht mit Variantenzeile doppelte Sätze einzulesen
                If sAbschnitt = "Drucktext1" Or sAbschnitt = "Drucktext2" Or sAbschnitt = "BezVariante" Then
                    bOK = False
                Else ' überlesen mit Umschalten
                    bOK = True
                End If
            End If

            ' While skipping, the loop still watches for "/Allg" so that it stops at the section
            ' end and does not read into the next section.
            If bOK Then 'überlesen

                If sAbschnitt = "/Allg" Then Exit While

            Else 'vom KW_Element lesen.

                Select Case sAbschnitt
                    Case "Aktiv"
                        If sParra = "0" Then
                            If xiProgramm = 1 Then
                                If (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then
                                End If
                            End If
                        End If

                    Case "Kbez"
                        SSKrsysa(SSKz.iRsys).sKbez = sParra
                    Case "Bez"
                        SSKrsysa(SSKz.iRsys).sBez = sParra
                        ' For AluPlus the system text is kept only in the general entry, and the
                        ' variant text comes from BezVariante. For other materials the variant
                        ' text is copied from the system text.
                        If CSaftmerk.material.IsAluPlus Then
                            ' sparen wegen Strg+U Befehl instabil
                        Else
                            ' bei allen anderen Materialien nur 1 Variante 
                            ' also Var-Text=System-Text
                            SSKrsysv(SSKz.iRsysVar).sBez = sParra
                        End If

                    Case "Online"
                        SSKrsysa(SSKz.iRsys).sOnline = sParra

                    Case "BezVariante"
                        SSKrsysv(SSKz.iRsysVar).sBez = sParra
                    Case "Drucktext1"
                        SSKrsysv(SSKz.iRsysVar).sDruckText(0) = sParra
                    Case "Drucktext2"
                        SSKrsysv(SSKz.iRsysVar).sDruckText(1) = sParra
                    Case "GehrungFalz"
                        ' Val returns 0 for non-numeric text, so the flag is set for any non-zero
                        ' number. For example, "2" sets it and "x" clears it.
                        SSKrsysa(SSKz.iRsys).bGehrungUeberFalz = Not (Val(sParra) = 0)
                    Case "Mehrlaeufig"
                        SSKrsysa(SSKz.iRsys).bMehrlaeufig = Not (Val(sParra) = 0)
                    Case "Laufspuren"
                        SSKrsysa(SSKz.iRsys).iAnzSpuren = Val(sParra)
                    Case "MinBr"
                        SSKrsysa(SSKz.iRsys).eMinBreite = Val(sParra)
                    Case "MinHoe"
                        SSKrsysa(SSKz.iRsys).eMinHoehe = Val(sParra)
                    Case "Ufwert"
                        SSKrsysa(SSKz.iRsys).eUfWert = Val(sParra)
                    Case "GehrungKleinsterWinkel"
                        SSKrsysa(SSKz.iRsys).eGrzwinkelGehrung = Val(sParra)
                    Case "BldAussenOeffnend"
                        ' This flag and the next one, unlike the Val-based flags above, are set
                        ' only for the exact text "1".
                        SSKrsysa(SSKz.iRsys).bSystemAussenOeffnend = (sParra = "1")
                    Case "VerwendungZusatzprofile"
                        SSKrsysa(SSKz.iRsys).bZusatzProfJeElement = (sParra = "1")
                    Case "EzDicht"
                        SSKrsysa(SSKz.iRsys).yEzDichtFlgFib = Val(sParra)
                    Case "AxDicht"
                        SSKrsysa(SSKz.iRsys).yAxDichtFlgFib = Val(sParra)
                    Case "/Allg"
                        Exit While
                End Select
            End If
        End While
        csFehlerzeile = pvError
    End Sub

    ''' <summary>
    ''' Reads one Kaempfer, Pfosten or Riegel section. Each Pfzeile or Rizeile appends a row to
    ''' SSKrsysp. Each Anschlusszeile is numbered within this section and mapped to a slot of
    ''' yEckPtrPR.
    ''' </summary>
    Public Sub STDK_Rahmensystem_Kaempfer(ByVal piFaktor As Short, ByVal piSummand As Short)
        Dim pvError As Integer
        Dim iZanz As Short
        Dim iAnschzeile As Short


        Dim sAbschnitt As String
        Dim sZeile As String
        Dim sParra As String


        pvError = csFehlerzeile
        csFehlerzeile = 6023170

        sAbschnitt = String.Empty : sZeile = String.Empty : sParra = String.Empty

        While Not EOF_C
            sZeile = Input_C

            STDK_HoleDaten(sZeile, sAbschnitt, sParra)

            Select Case sAbschnitt
                Case "Pfzeile"
                    ' Pfzeile and Rizeile both append a profile row. They differ only in the kind
                    ' value, 5 or 6, stored in the row's yLage.
                    SSKz.iBsysProf = SSKz.iBsysProf + 1
                    'UPGRADE_WARNING: Das Array SSKrsysp wurde auf [1 To SSKz.iBsysProf] festgelegt.
                    ReDim Preserve SSKrsysp(SSKz.iBsysProf)
                    Initialize(SSKrsysp)
                    STDK_Rahmensystem_Kaempfer_PfRizeile(5)
                Case "Rizeile"
                    SSKz.iBsysProf = SSKz.iBsysProf + 1
                    'UPGRADE_WARNING: Das Array SSKrsysp wurde auf [1 To SSKz.iBsysProf] festgelegt.
                    ReDim Preserve SSKrsysp(SSKz.iBsysProf)
                    Initialize(SSKrsysp)
                    STDK_Rahmensystem_Kaempfer_PfRizeile(6)

                Case "Anschlusszeile"
                    iZanz = iZanz + 1 ' Anzahl der Zeilen geht von 1 bis 10
                    ' iZanz counts the connection lines in this section from 1. For example, the
                    ' third Anschlusszeile in a Pfosten section gives 2 * (3 - 1) + 2 = 6.
                    iAnschzeile = piFaktor * (iZanz - 1) + piSummand
                    STDK_Rahmensystem_Kaempfer_Anschlusszeile(iAnschzeile)

                ' Any of the three closing tags ends the section, whichever section was opened.
                Case "/Kaempfer", "/Pfosten", "/Riegel"
                    Exit While
            End Select
        End While
        csFehlerzeile = pvError
    End Sub


    ''' <summary>
    ''' Fills the four corner-connection values of slot piIdx in the newest variant's yEckPtrPR from
    ''' the lines up to "/Anschlusszeile".
    ''' </summary>
    Public Sub STDK_Rahmensystem_Kaempfer_Anschlusszeile(ByRef piIdx As Short)
        Dim pvError As Integer

        Dim sAbschnitt As String
        Dim sZeile As String
        Dim sParra As String


        pvError = csFehlerzeile
        csFehlerzeile = 6023172

        sAbschnitt = String.Empty : sZeile = String.Empty : sParra = String.Empty

        While Not EOF_C
            sZeile = Input_C
            STDK_HoleDaten(sZeile, sAbschnitt, sParra)

            Select Case sAbschnitt
                Case "LU90"
                    ' The text gets "/--" appended before STDK_Eckverb resolves it. CByte raises
                    ' an OverflowException if the result lies outside 0 to 255. Columns 1 to 4
                    ' hold LU90, RO90, LUnicht90 and ROnicht90.
                    SSKrsysv(SSKz.iRsysVar).yEckPtrPR(piIdx, 1) = CByte(STDK_Eckverb(True, sParra & "/--"))

                Case "RO90"
                    SSKrsysv(SSKz.iRsysVar).yEckPtrPR(piIdx, 2) = CByte(STDK_Eckverb(True, sParra & "/--"))

                Case "LUnicht90"
                    SSKrsysv(SSKz.iRsysVar).yEckPtrPR(piIdx, 3) = CByte(STDK_Eckverb(True, sParra & "/--"))

                Case "ROnicht90"
                    SSKrsysv(SSKz.iRsysVar).yEckPtrPR(piIdx, 4) = CByte(STDK_Eckverb(True, sParra & "/--"))

                Case "/Anschlusszeile"
                    Exit While
            End Select
        End While
        csFehlerzeile = pvError
    End Sub


    ' bYPos muss wieder als bYLage verwenden, da STD_AutoZulaessigkeitImSystem_zuKaempferProfil_Synchr auf TKSbldSystemZeile.yLage initialisiert (siehe Kommentar dort dazu)
    ' Bei Rizeile wird "6" geschrieben, bei Pfzeile "5".
    Public Sub STDK_Rahmensystem_Kaempfer_PfRizeile(ByRef pyWas As Byte)
        ' Fills the newest SSKrsysp row, which the caller has just appended, with its kind and its
        ' main-profile pointer. It then registers that profile for the automatic permissions.
        Dim pvError As Integer

        Dim sAbschnitt As String
        Dim sZeile As String
        Dim sParra As String

        Dim sBez As String
        Dim sBez2 As String


        pvError = csFehlerzeile
        csFehlerzeile = 6023174

        sAbschnitt = String.Empty : sZeile = String.Empty : sParra = String.Empty
        sBez = String.Empty : sBez2 = String.Empty

        ' ### Zeiger auf Was-Tabelle
        SSKrsysp(SSKz.iBsysProf).yLage = pyWas

        While Not EOF_C
            sZeile = Input_C
            STDK_HoleDaten(sZeile, sAbschnitt, sParra)

            Select Case sAbschnitt
                ' Profil and Profilvariante are only remembered here. They must come before
                ' "HauptProfil" in the stream, because that line uses the values read so far.
                Case "Profil"
                    sBez = sParra

                Case "Profilvariante"
                    sBez2 = sParra

                Case "HauptProfil"
                    ' The main profile is looked up by the remembered profile and variant names,
                    ' and the pointer is stored in the row.
                    SSKrsysp(SSKz.iBsysProf).iStdPtr = STDK_Hauptprofil(sBez, False, sBez2)
                    ' The new pointer is added to the system's automatic permissions with kind 1.
                    STDK_AutoZulInSystem_Hinzu(1, SSKrsysp(SSKz.iBsysProf).iStdPtr)

                Case "/Pfzeile", "/Rizeile"
                    Exit While
            End Select
        End While
        csFehlerzeile = pvError
    End Sub


End Module
