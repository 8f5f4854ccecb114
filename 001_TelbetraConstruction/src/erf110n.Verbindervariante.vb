' Reads connector profile, connector variant, F1 help text and roller shutter profile data from a
' tag-structured input stream into shared module arrays. Each routine reads lines with Input_C
' until EOF_C, splits each line into a tag and a value with STDK_HoleDaten, and dispatches on the
' tag. A nested section is handed to a sub-reader, which consumes lines up to its own closing tag
' and then returns control to the caller's loop at the following line. The top-level readers open
' a service with STDK_Service_Open, passing parameters built by STDK_ParameterHinzu, and close it
' afterwards; the sub-readers assume the stream is already positioned inside their section. Every
' routine saves the shared csFehlerzeile marker, sets its own value and puts the saved value back
' on each exit path, so nested calls leave the caller's marker intact.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

Partial Module erf110n

#Region "STDK_Verbinderprofil_Ausfuehrung"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_Verbinderprofil_Ausfuehrung
    ' Funktion   : Ausführungsgruppe für Verbinderprofil einlesen
    ' Aufruf     : STDK_Verbinderprofil_Ausfuehrung
    '---------------------------------------------------------------------------
    Sub STDK_Verbinderprofil_Ausfuehrung()
        ' The caller's marker is kept here and restored at the end, so the marker set during this
        ' section does not leak out to the caller.
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023374
        Dim sZeile As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty

        ' Every field is written into SSAverbprof(SSAz.iVbProf), so the caller must have set
        ' SSAz.iVbProf to the profile being filled. Unknown tags are ignored, and the loop ends at
        ' "/Ausfuehrung" or at the end of the input.
        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                Case "AusfGrp"
                    SSAverbprof(SSAz.iVbProf).sAusfGrp = sZeile
                Case "BestellcodeOberfl"
                    SSAverbprof(SSAz.iVbProf).sAusfBestellkode = sZeile
                Case "AusfGrpTechKenn"
                    ' Val reads only the leading numeric part and uses a period as the decimal
                    ' separator, so "abc" gives 0 and "3,7" gives 3. CShort then rounds to a whole
                    ' number.
                    SSAverbprof(SSAz.iVbProf).iAusfTechKenn = CShort(Val(sZeile))
                Case "Verschnitt"
                    SSAverbprof(SSAz.iVbProf).eAusfVerschn = CSng(Val(sZeile))
                Case "Online"
                    SSAverbprof(SSAz.iVbProf).sAusfOnline = sZeile
                Case "PreisGrp"
                    SSAverbprof(SSAz.iVbProf).sPrGrp = sZeile
                Case "Preis"
                    SSAverbprof(SSAz.iVbProf).eAusfPreis = CSng(Val(sZeile))
                Case "PreisGrpPrf"
                    SSAverbprof(SSAz.iVbProf).sPrGrpPrf = sZeile
                Case "Rabattgruppe"
                    SSAverbprof(SSAz.iVbProf).sRabattGrp = sZeile
                Case "Rabatt"
                    SSAverbprof(SSAz.iVbProf).eAusfRabatt = CSng(Val(sZeile))
                Case "OptiKalk"
                    SSAverbprof(SSAz.iVbProf).iOptiKalkAusf = CShort(Val(sZeile))
                Case "Stangenliste"
                    ' The bar list is a nested section: the sub-reader consumes lines through
                    ' "/Stangenliste", and this loop then resumes with the next execution-group
                    ' tag.
                    STDK_Verbinderprofil_StangenListe()
                Case "/Ausfuehrung"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_Verbinderprofil_StangenListe"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_Verbinderprofil_StangenListe
    ' Funktion   : Stangenliste für Verbinderprofil einlesen
    ' Aufruf     : STDK_Verbinderprofil_StangenListe
    '---------------------------------------------------------------------------
    Sub STDK_Verbinderprofil_StangenListe()
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023376
        Dim sZeile As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                Case "Stange"
                    ' An iPtrLg of 0 marks a profile with no bars yet, so the first bar records
                    ' where its block starts in SSKstangen. For example, with SSKz.iStangen = 4,
                    ' iPtrLg becomes 5, and three bars fill slots 5, 6 and 7 with iAnzLg = 3.
                    If SSAverbprof(SSAz.iVbProf).iPtrLg = 0 Then
                        SSAverbprof(SSAz.iVbProf).iPtrLg = CShort(SSKz.iStangen + 1)
                        SSAverbprof(SSAz.iVbProf).iAnzLg = 0
                    End If
                    ' Each "Stange" section is parsed by the line reader, which appends one bar
                    ' and increments iAnzLg for the current profile.
                    STDK_Verbinderprofil_StangenZeile()
                Case "/Stangenliste"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_Verbinderprofil_StangenZeile"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_Verbinderprofil_StangenZeile
    ' Funktion   : Stangenzeile für Verbinderprofil einlesen
    ' Aufruf     : STDK_Verbinderprofil_StangenZeile
    '---------------------------------------------------------------------------
    Sub STDK_Verbinderprofil_StangenZeile()
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023378
        Dim sZeile As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty

        ' The count is raised and the slot is allocated before any tag is read, so every later
        ' value in this section goes to SSKstangen(SSKz.iStangen). ReDim Preserve keeps the bars
        ' already read.
        SSAverbprof(SSAz.iVbProf).iAnzLg += 1
        SSKz.iStangen += 1
        ReDim Preserve SSKstangen(SSKz.iStangen)
        Initialize(SSKstangen)

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                Case "Laenge"
                    ' Val recognises only a period as the decimal separator, so a length such as
                    ' "6,5" becomes "6.5" here and is read as 6.5 rather than 6.
                    sZeile = Replace(sZeile, ",", ".")
                    SSKstangen(SSKz.iStangen).eStangenLg = CSng(Val(sZeile))
                Case "Bestellcode"
                    SSKstangen(SSKz.iStangen).sBestellkode = sZeile
                Case "Standard"
                    ' The value copied is the length read so far in this section, so "Laenge" must
                    ' come before "Standard" for the standard length to be correct. The same
                    ' length goes into both eLgStange(1) and eLgStange(2).
                    If sZeile = "1" Then
                        SSAverbprof(SSAz.iVbProf).eLgStange(1) = SSKstangen(SSKz.iStangen).eStangenLg
                        SSAverbprof(SSAz.iVbProf).eLgStange(2) = SSKstangen(SSKz.iStangen).eStangenLg
                    End If
                Case "/Stange"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_F1Verbinderprofil"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_F1Verbinderprofil
    ' Funktion   : Verbinderdaten für F1-Text einlesen
    ' Aufruf     : STDK_F1Verbinderprofil
    '---------------------------------------------------------------------------
    Sub STDK_F1Verbinderprofil(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)
        ' piAnzS and ptDaten are passed ByRef, so the caller's counter and array grow by one entry
        ' for each "Kbez" read below.
        Dim iRetVal As Short
        Dim iParaVal As Short
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023380
        Dim sErrMld As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty
        Dim sdummy As String = String.Empty
        Dim sParaFeld(1) As String

        Initialize(sParaFeld, String.Empty)

        ' Service 44 is opened without parameters, because sParaFeld is only initialised and
        ' iParaVal stays 0.
        Call STDK_Service_Open(44, 0, String.Empty, iParaVal, sParaFeld, sErrMld, iRetVal, 0, "", "")
        ' When the open fails, the error is recorded with level 2. It is recorded again with level
        ' 4 only when xiProgramm is 1 and xbLesenPos is True. The routine then returns without
        ' reading or closing anything.
        If iRetVal <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 7001, 12, String.Empty, iRetVal, False)
            If xiProgramm = 1 And xbLesenPos = True Then
                Call ALLG_FEHL_aufnehmen(4, 7001, 12, String.Empty, iRetVal, False)
            End If
            csFehlerzeile = iFehlerzeileMerk
            Exit Sub
        End If

        ' This reader has no closing tag and runs to the end of the service output. Lines outside
        ' "F1zeile" sections are ignored.
        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sdummy)
            Select Case sTag
                Case "F1zeile"
                    Call STDK_F1Verbinderprofil_F1zeile(piAnzS, ptDaten)
            End Select
        Loop

        Call STDK_Service_Close(sErrMld)

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_F1Verbinderprofil_F1zeile"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_F1Verbinderprofil_F1zeile
    ' Funktion   : Verbinderdaten für F1-Text eine Zeile lang einlesen
    ' Aufruf     : STDK_F1Verbinderprofil_F1zeile
    '---------------------------------------------------------------------------
    Sub STDK_F1Verbinderprofil_F1zeile(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023382
        Dim sZeile As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                Case "Kbez"
                    ' "Kbez" starts a new entry, so it must come first in each "F1zeile" section.
                    ' A "Bez" or "Drucktext" read before it would overwrite entry piAnzS, which is
                    ' the previous entry or slot 0.
                    piAnzS += 1
                    ReDim Preserve ptDaten(piAnzS)
                    Initialize(ptDaten)
                    ptDaten(piAnzS).sKbez = sZeile
                Case "Bez"
                    ' Only one of the two texts reaches sBez. With bDrucktexteF1 False, "Bez" is
                    ' stored and "Drucktext" is ignored; with True it is the other way round.
                    If gtBenutzer.bDrucktexteF1 = False Then
                        ptDaten(piAnzS).sBez = sZeile
                    End If
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 = True Then
                        ptDaten(piAnzS).sBez = sZeile
                    End If
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_F1Verbindervariante"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_F1Verbindervariante
    ' Funktion   : Verbinder-Variantendaten für F1-Text einlesen
    ' Aufruf     : STDK_F1Verbindervariante
    '---------------------------------------------------------------------------
    Sub STDK_F1Verbindervariante(ByVal piVbKz As Short, ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)
        Dim iRetVal As Short
        Dim iParaVal As Short
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023384
        Dim sErrMld As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty
        Dim sdummy As String = String.Empty
        Dim sParaFeld(1) As String

        Initialize(sParaFeld, String.Empty)

        ' The connector's short name from SSAverb(piVbKz) is the only service parameter, so piVbKz
        ' must be a valid index into SSAverb.
        With SSAverb(piVbKz)
            Call STDK_ParameterHinzu(.sKbez, iParaVal, sParaFeld)
        End With

        Call STDK_Service_Open(43, 0, String.Empty, iParaVal, sParaFeld, sErrMld, iRetVal, 0, "", "")
        If iRetVal <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 7001, 12, String.Empty, iRetVal, False)
            If xiProgramm = 1 And xbLesenPos = True Then
                Call ALLG_FEHL_aufnehmen(4, 7001, 12, String.Empty, iRetVal, False)
            End If
            csFehlerzeile = iFehlerzeileMerk
            Exit Sub
        End If

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sdummy)
            Select Case sTag
                ' Each "F1zeile" section is read with the variant-specific line reader, whose tag
                ' mapping differs from the profile reader.
                Case "F1zeile"
                    Call STDK_F1Verbindervariante_F1zeile(piAnzS, ptDaten)
            End Select
        Loop

        Call STDK_Service_Close(sErrMld)

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_F1Verbindervariante_F1zeile"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_F1Verbindervariante_F1zeile
    ' Funktion   : Verbinder-Variantendaten für F1-Text eine Zeile lang einlesen
    ' Aufruf     : STDK_F1Verbindervariante_F1zeile
    '---------------------------------------------------------------------------
    Sub STDK_F1Verbindervariante_F1zeile(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023386
        Dim sZeile As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sTag As String = String.Empty

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                ' For variants, "Bez" opens the entry and fills sKbez, and "Drucktext" always
                ' fills sBez, with no dependence on bDrucktexteF1.
                Case "Bez"
                    piAnzS += 1
                    ReDim Preserve ptDaten(piAnzS)
                    Initialize(ptDaten)
                    ptDaten(piAnzS).sKbez = sZeile
                Case "Drucktext"
                    ptDaten(piAnzS).sBez = sZeile
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_Verbindervariante"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_Verbindervariante
    ' Funktion   : Variantendaten für Verbinder einlesen
    '              Rückgabe: Zeigerposition der akt. Variante in SSAverbvar
    ' Aufruf     : STDK_Verbindervariante(iVbKz, sVbVar)
    '---------------------------------------------------------------------------
    Function STDK_Verbindervariante(ByVal piVbKz As Short, ByVal psVbVar As String) As Short
        Dim iRetVal As Short
        Dim iParaVal As Short
        Dim bExistFalse As Boolean
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023388
        Dim i As Short
        Dim sVbMerk As String = String.Empty
        Dim sErrMld As String = String.Empty
        Dim sTag As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sdummy As String = String.Empty
        Dim sParaFeld() As String

        ' A variant counts as already loaded only when all three match: the name, the connector
        ' index and the current SSAz.iAktEgBl. In that case its index is returned without any
        ' service call.
        For i = 1 To SSAz.iVbVar
            If SSAverbvar(i).sKbezVar = psVbVar _
            AndAlso SSAverbvar(i).iPtrVb = piVbKz _
            AndAlso SSAverbvar(i).iPtrEgBl = SSAz.iAktEgBl Then
                STDK_Verbindervariante = i
                csFehlerzeile = iFehlerzeileMerk
                Exit Function
            End If
        Next

        ' The result stays 0 unless an "Exist" tag below creates a new entry. A failed open or an
        ' "Exist" value of "0" both leave it at 0.
        STDK_Verbindervariante = 0

        ' The connector's short name is added first and the variant name second, which sets the
        ' order of parameters seen by service 42.
        ReDim sParaFeld(1)
        Initialize(sParaFeld, String.Empty)

        With SSAverb(piVbKz)
            Call STDK_ParameterHinzu(.sKbez, iParaVal, sParaFeld)
        End With
        Call STDK_ParameterHinzu(psVbVar, iParaVal, sParaFeld)

        Call STDK_Service_Open(42, 0, String.Empty, iParaVal, sParaFeld, sErrMld, iRetVal, 0, "", "")
        If iRetVal <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 1005, 12, psVbVar, iRetVal, False)
            csFehlerzeile = iFehlerzeileMerk
            Exit Function
        End If

        Do While Not EOF_C()
            sSave = Input_C()
            ' Once the variant is reported missing, the remaining lines are still read with
            ' Input_C but ignored. The stream is thus drained before the service is closed.
            If bExistFalse = False Then
                STDK_HoleDaten(sSave, sTag, sdummy)
                Select Case sTag
                    Case "VariantenBez"
                        ' The entry name stored at "Exist" is the one the service sent as
                        ' "VariantenBez", so that tag must come before "Exist". The cache check
                        ' above compares this stored name with psVbVar.
                        sVbMerk = sdummy
                    Case "Exist"
                        If sdummy = "0" Then
                            Call ALLG_FEHL_aufnehmen(2, 1005, 12, psVbVar, 104, False)
                            bExistFalse = True
                            ' The jump to the label at the loop's end acts as "continue": the next
                            ' line is read and, with bExistFalse now set, ignored.
                            GoTo STDK_Verbindervariante_Nx
                        End If
                        ' A new variant is appended and its index becomes the result. Any
                        ' "Verbinder" sections that follow write into this entry through
                        ' SSAz.iVbVar.
                        SSAz.iVbVar += 1
                        ReDim Preserve SSAverbvar(SSAz.iVbVar)
                        Initialize(SSAverbvar)
                        SSAverbvar(SSAz.iVbVar).sKbezVar = sVbMerk
                        SSAverbvar(SSAz.iVbVar).iPtrVb = piVbKz
                        SSAverbvar(SSAz.iVbVar).iPtrEgBl = SSAz.iAktEgBl
                        STDK_Verbindervariante = SSAz.iVbVar
                    Case "Verbinder"
                        ' The data reader attaches its records to SSAverbvar(SSAz.iVbVar), so
                        ' "Exist" must already have created the variant.
                        Call STDK_Verbindervariante_Daten()
                End Select
            End If
STDK_Verbindervariante_Nx:
        Loop

        Call STDK_Service_Close(sErrMld)

        csFehlerzeile = iFehlerzeileMerk
    End Function
#End Region

#Region "STDK_Verbindervariante_Daten"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_Verbindervariante_Daten
    ' Funktion   : Variantendaten für Verbinder einlesen
    ' Aufruf     : STDK_Verbindervariante_Daten
    '---------------------------------------------------------------------------
    Sub STDK_Verbindervariante_Daten()
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023390
        Dim sVbProf As String = String.Empty
        Dim sTag As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sZeile As String = String.Empty

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sZeile)
            Select Case sTag
                ' Each "Profil" tag starts a new SSAverbdaten record linked to the current
                ' variant. iPtrDaten keeps the first record's index and iAnzDaten counts them. For
                ' example, with iVbDaten = 10, two profiles create records 11 and 12, giving
                ' iPtrDaten = 11 and iAnzDaten = 2.
                Case "Profil"
                    SSAz.iVbDaten += 1
                    ReDim Preserve SSAverbdaten(SSAz.iVbDaten)
                    Initialize(SSAverbdaten)
                    If SSAverbvar(SSAz.iVbVar).iPtrDaten = 0 Then SSAverbvar(SSAz.iVbVar).iPtrDaten = SSAz.iVbDaten
                    SSAverbvar(SSAz.iVbVar).iAnzDaten += 1
                    ' The profile name is held here until "VerbinderProfil" arrives, so "Profil"
                    ' must come before it within each record.
                    sVbProf = sZeile
                Case "VerbinderProfil"
                    ' The index returned by STDK_Verbinderprofil for the held name is stored in
                    ' iPtrVerb, which links this record to a connector profile entry.
                    SSAverbdaten(SSAz.iVbDaten).iPtrVerb = STDK_Verbinderprofil(sVbProf, False)
                Case "Formel"
                    SSAverbdaten(SSAz.iVbDaten).sFormel = sZeile
                Case "Lage"
                    SSAverbdaten(SSAz.iVbDaten).iLage = CShort(Val(sZeile))
                Case "Online"
                    SSAverbdaten(SSAz.iVbDaten).sOnline = sZeile
                Case "WinkelVon"
                    SSAverbdaten(SSAz.iVbDaten).eWinkelVon = CSng(Val(sZeile))
                Case "WinkelBis"
                    SSAverbdaten(SSAz.iVbDaten).eWinkelBis = CSng(Val(sZeile))
                Case "Laenge"
                    ' Unlike the bar length, no comma is converted here, so Val reads "12,5" as
                    ' 12.
                    SSAverbdaten(SSAz.iVbDaten).eLaenge = CSng(Val(sZeile))
                Case "/Verbinder"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = iFehlerzeileMerk
    End Sub
#End Region

#Region "STDK_RollProfil"
    '---------------------------------------------------------------------------
    ' Prozedur   : STDK_RollProfil
    ' Funktion   : Daten für Rollladen einlesen
    ' Aufruf     : STDK_RollProfil
    '---------------------------------------------------------------------------
    Function STDK_RollProfil(ByRef psProf As String, Optional ByRef pbServiceAufruf As Boolean = False) As Short
        Dim iParaVal As Short
        Dim iRetVal As Short ' Return für Daten
        Dim iProf As Short
        Dim bExistFalse As Boolean
        Dim iFehlerzeileMerk As Integer = csFehlerzeile
        csFehlerzeile = 6023392
        Dim i As Short
        Dim iService As Short
        Dim sErrMld As String = String.Empty
        Dim sTag As String = String.Empty
        Dim sSave As String = String.Empty
        Dim sdummy As String = String.Empty
        Dim sVbMerk As String = String.Empty
        Dim sParaFeld() As String

        ' The result is 0 unless a profile is found or created, including on every early exit
        ' below.
        STDK_RollProfil = 0
        ' The lookup uses a trimmed copy of the name, while the service receives psProf unchanged.
        sVbMerk = Trim(psProf)

        ' An empty name with a service call returns 0 at once, without opening any service.
        If sVbMerk = String.Empty And pbServiceAufruf = True Then
            csFehlerzeile = iFehlerzeileMerk
            Exit Function
        End If

        'vorhandenen Datensatz prüfen
        For i = 1 To SSAz.iRollProf
            ' Names are compared without regard to case, so "ab" matches "AB".
            If UCase(SSArollprof(i).sKbez) = UCase(sVbMerk) Then
                STDK_RollProfil = i
                ' With a service call, a cached hit returns its index directly. Without one, the
                ' caller's stream is still inside this profile's section. bExistFalse is therefore
                ' set so that the loop below skips to "/RollladenProfil" and the found index is
                ' returned.
                If pbServiceAufruf = True Then
                    csFehlerzeile = iFehlerzeileMerk
                    Exit Function
                Else
                    bExistFalse = True
                    Exit For
                End If
            End If
        Next

        ' Without a service call, nothing is opened here. The loop reads from the stream the
        ' caller already has open, and the close at the end is skipped as well.
        If pbServiceAufruf = True Then
            'von Service holen
            If CSaftmerk.material.IsAluPlus Then
                iService = 14
            Else
                iService = 48
            End If

            ReDim sParaFeld(1)
            Initialize(sParaFeld, String.Empty)
            Call STDK_ParameterHinzu(psProf, iParaVal, sParaFeld)
            Call STDK_Service_Open(iService, 2, String.Empty, iParaVal, sParaFeld, sErrMld, iRetVal, 0, "", "")
            If iRetVal <> 0 Then
                Call ALLG_FEHL_aufnehmen(2, 5011, 12, psProf, iRetVal, False)
                csFehlerzeile = iFehlerzeileMerk
                Exit Function
            End If
        End If

        Do While Not EOF_C()
            sSave = Input_C()
            STDK_HoleDaten(sSave, sTag, sdummy)
            ' In skip mode only the closing tag matters. Every other line is consumed and dropped,
            ' so the stream ends up after this profile's section.
            If bExistFalse = True Then
                If sTag = "/RollladenProfil" Then Exit Do
            Else
                Select Case sTag
                    Case "Allg"
                        ' A positive iProf from the general-data reader is used as the index of an
                        ' existing SSArollprof entry. That index is returned, psProf gets the
                        ' stored name, and the rest of the section is skipped.
                        Call STDK_RollProfil_Allg(iProf)
                        If (iProf > 0) Then
                            bExistFalse = True
                            psProf = SSArollprof(iProf).sKbez
                            STDK_RollProfil = iProf
                            GoTo STDK_RollProfil_Nx
                        End If
                        ' Otherwise psProf is updated to the name stored in the newest entry, so
                        ' the caller receives the name as it was read.
                        psProf = SSArollprof(SSAz.iRollProf).sKbez
                    Case "Verwendung"
                        Call STDK_RollProfil_Verwendung()
                    Case "Masse"
                        Call STDK_RollProfil_Masse()
                    Case "Zeiten"
                        ' The "Zeiten" and "Zusatzprofile" sections fill the pointer and count
                        ' fields of the newest entry. These, like "Allg", "Verwendung" and
                        ' "Masse", rely on "Exist" having appended that entry first.
                        With SSArollprof(SSAz.iRollProf)
                            Call STDK_Zeiten(.iTptr, .iTanz)
                        End With
                    Case "Zusatzprofile"
                        With SSArollprof(SSAz.iRollProf)
                            Call STDK_ZusatzprofileZumProfil(.iZptr, .iZanz)
                        End With
                    Case "Exist"
                        If sdummy = "0" Then
                            Call ALLG_FEHL_aufnehmen(2, 5011, 12, psProf, 104, False)
                            ' The comparison is True for any non-empty csanzeige, so the second
                            ' error record is also written when a display text is set.
                            If xiProgramm = 1 And (xbLesenPos = True Or csanzeige > String.Empty) Then
                                Call ALLG_FEHL_aufnehmen(4, 5011, 12, psProf, 104, False)
                            End If
                            bExistFalse = True
                            GoTo STDK_RollProfil_Nx
                        End If
                        ' The new entry is appended and its index becomes the result, before any
                        ' section data is read into it.
                        SSAz.iRollProf += 1
                        ReDim Preserve SSArollprof(SSAz.iRollProf)
                        Initialize(SSArollprof)
                        STDK_RollProfil = SSAz.iRollProf
                    Case "/RollladenProfil"
                        ' The closing tag leaves the loop at once, going straight to the close
                        ' step.
                        GoTo STDK_RollProfil_ende
                End Select
            End If
STDK_RollProfil_Nx:
        Loop

STDK_RollProfil_ende:
        ' The service is closed only when this call opened it. Otherwise the stream belongs to the
        ' caller, which keeps reading from it after the closing tag.
        If pbServiceAufruf = True Then
            Call STDK_Service_Close(sErrMld)
        End If

        csFehlerzeile = iFehlerzeileMerk
    End Function
#End Region

End Module
