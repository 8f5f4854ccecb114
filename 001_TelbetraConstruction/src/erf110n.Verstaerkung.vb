' Parses tagged name/value lines from the stream read by EOF_C and Input_C into global record
' arrays: the dimensions and usage bits of the current SSKvs entry, per-chamber formula and raster
' rows of a profile, and the tables of a main profile. Each reader loops over lines split by
' STDK_HoleDaten, dispatches on the name and stops at its own closing tag, so nested readers such
' as the Kammerzeile, Rasterzeile and Datenzeile routines consume just their block and hand the
' stream back to the caller's loop. STDK_VerstaerkungFormel and STDK_VerstTab first look for
' already loaded records matching the current CSaftmerk.sVstVar, and otherwise open a service
' stream with STDK_Service_Open, read it and close it again. New records are appended by growing
' the arrays with ReDim Preserve and are tied together through pointer fields. Every routine saves
' csFehlerzeile, sets its own code and restores the saved value before returning.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Partial Public Module erf110n
    ''' <summary>
    ''' Fills the dimension fields of the record at SSKz.iVs, so that index must already point to
    ''' the entry being read; reading ends at "/Masse" or at end of stream. Val turns a non-numeric
    ''' value into 0, and unknown names are skipped without error.
    ''' </summary>
    Public Sub STDK_Verstaerkung_Masse()
        Dim iProcLokFehlZeile As Integer
        Dim sName, sSave, sParam As String
        iProcLokFehlZeile = csFehlerzeile
        csFehlerzeile = 6023238
        'sprungverteiler initialisieren
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            Select Case sName
                Case "Breite" : SSKvs(SSKz.iVs).eBreite = Val(sParam)
                Case "InnenBreite" : SSKvs(SSKz.iVs).eBrI = Val(sParam)
                Case "Dicke" : SSKvs(SSKz.iVs).eDicke = Val(sParam)
                Case "TechAbw" : SSKvs(SSKz.iVs).eTechAbw = Val(sParam)
                Case "MechAbw" : SSKvs(SSKz.iVs).eMechAbw = Val(sParam)
                Case "Gewicht" : SSKvs(SSKz.iVs).eKgLfm = Val(sParam)
                Case "IxWert" : SSKvs(SSKz.iVs).eIx = Val(sParam)
                Case "IyWert" : SSKvs(SSKz.iVs).eIy = Val(sParam)
                Case "/Masse" : Exit Do
                Case Else
            End Select
        Loop
        csFehlerzeile = iProcLokFehlZeile
    End Sub

    ''' <summary>
    ''' Adds usage bits to yVerw of the record at SSKz.iVs: the four system names set &amp;H1,
    ''' &amp;H2, &amp;H4 and &amp;H8 whatever their value, and bits already set are kept, so
    ''' BldSystem plus FibSystem gives &amp;H9. FarbKz is the only value read as a number here.
    ''' </summary>
    Public Sub STDK_Verstaerkung_Verwendung()
        Dim iProcLokFehlZeile As Integer
        Dim sName, sSave, sParam As String
        iProcLokFehlZeile = csFehlerzeile
        csFehlerzeile = 6023240
        'sprungverteiler initialisieren
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            Select Case sName
                Case "BldSystem" : SSKvs(SSKz.iVs).yVerw = SSKvs(SSKz.iVs).yVerw Or &H1
                Case "FlgSystem" : SSKvs(SSKz.iVs).yVerw = SSKvs(SSKz.iVs).yVerw Or &H2
                Case "VbFlgSystem" : SSKvs(SSKz.iVs).yVerw = SSKvs(SSKz.iVs).yVerw Or &H4
                Case "FibSystem" : SSKvs(SSKz.iVs).yVerw = SSKvs(SSKz.iVs).yVerw Or &H8
                Case "FarbKz" : SSKvs(SSKz.iVs).yFarbKz = Val(sParam)
                Case "/Verwendung" : Exit Do
                Case Else
            End Select
        Loop
        csFehlerzeile = iProcLokFehlZeile
    End Sub

    ''' <summary>
    ''' Returns the index in SSKvsf of the formula row for profile piStdPtr whose connection code,
    ''' chamber position and current sVstVar match, or 0 if no such row is found or loaded.
    ''' </summary>
    Public Function STDK_VerstaerkungFormel(ByRef piStdPtr As Short, ByRef pyLageKammer As Byte, ByRef psVerb As String) As Short
        '--------------------------------------------------------------------------------
        'Fkt/Sub-Aufruf bei: STDK_Verstaerkung, BerechneVS
        'Fkt/Sub-Aufrufe   : STDK_HoleDaten, STDK_Service_Open,STDK_VerstaerkungFormel_Kammerzeile
        '                  : STDK_VerstaerkungFormel_Rasterzeile, STDK_Service_Close
        'Aufgabe           : Einlesen einer bedingten Formel einer Verstaerkung
        '--------------------------------------------------------------------------------
        Dim iProcLokFehlZeile As Integer
        Dim iServiceFehler As Short
        Dim iFormelPtr, iParastart, n, iZeile As Short
        Dim iKz As Short
        Dim sName, sSave As String
        Dim sParam As String
        Dim sParamName() As String
        Dim sLoadParameter As String
        Dim iArt As Integer
        Dim bFormelOk As Boolean
        Dim sVerb As String
        '
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        sLoadParameter = String.Empty
        iProcLokFehlZeile = csFehlerzeile : csFehlerzeile = 6023242
        sVerb = String.Empty
        n = 0
        ' The formula rows of a profile form a singly linked list starting at
        ' SSKvs(...).iPtrFormel and following each row's iPtrFormel until 0; a match returns at
        ' once without opening the service. If none matches, iFormelPtr is left on the last row so
        ' new rows can be appended behind it.
        iFormelPtr = SSKvs(piStdPtr).iPtrFormel       'Anfangspointer retten
        If iFormelPtr > 0 Then
            Do
                If SSKvsf(iFormelPtr).sVerbKz = psVerb And _
                   SSKvsf(iFormelPtr).yLageKammer = pyLageKammer And _
                   SSKvsf(iFormelPtr).sVstVar = CSaftmerk.sVstVar Then 'Dynamische Variable mit aufnehmen!
                    n = iFormelPtr 'Pointer auf ausgelesene Verbindung gefunden
                    csFehlerzeile = iProcLokFehlZeile
                    Return n
                End If
                If SSKvsf(iFormelPtr).iPtrFormel = 0 Then Exit Do
                iFormelPtr = SSKvsf(iFormelPtr).iPtrFormel 'Naechste Formel
            Loop
        End If
        'Die Formel wurde noch nicht eingelesen!
        ReDim sParamName(1)
        Initialize(sParamName, String.Empty)
        'Suchen, ob mit Übergabeparametern aufgerufen
        With SSKvs(piStdPtr)
            STDK_ParameterHinzu(.sKbez, iParastart, sParamName)
            STDK_ParameterHinzu(psVerb, iParastart, sParamName)
        End With

        'Bei Art (vergleich mit Werten aus VB-Service-Konstanten !!!
        iArt = 16 'Verstaerkung 
        ' Art becomes 144 (16 + 128) when the profile has no formula rows loaded yet, and stays 16
        ' otherwise.
        If SSKvs(piStdPtr).iPtrFormel = 0 Then iArt += 128
        'Suchmodus und Zehner setzen
        Call STDK_Service_Open(22, iArt, String.Empty, iParastart, sParamName, sLoadParameter, iServiceFehler, 0, "", "")
        ' A nonzero service error returns 0, as n is still 0 at this point, without reading the
        ' stream or calling STDK_Service_Close.
        If iServiceFehler Then csFehlerzeile = iProcLokFehlZeile : Return n

        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            Select Case sName
                ' The code read here is written into every later formula row of this block and is
                ' kept until the next Kz; it can differ from psVerb.
                Case "Kz"
                    sVerb = sParam
                ' iKz starts at 0; Aussen makes the chamber numbers of the following rows count
                ' from 4, Innen sets them back to count from 0.
                Case "Innen" : iKz = 0 ' Weiterlesen überspringen!
                Case "Aussen" : iKz = 4 ' Weiterlesen bestueckt!
                Case "Kammerzeile"
                    ' iFormelPtr is passed ByRef and comes back as the new row, so each further
                    ' row is linked after the previous one. A row whose chamber equals
                    ' pyLageKammer sets n, so with several matching rows the last one is returned;
                    ' sVerb is not compared at this point.
                    Call STDK_VerstaerkungFormel_Kammerzeile(sVerb, piStdPtr, pyLageKammer, iFormelPtr, iKz, bFormelOk)
                    If bFormelOk = True Then
                        bFormelOk = False
                        n = iFormelPtr
                    End If
                Case "Rasterzugriff" : SSKvs(piStdPtr).yZugriff = Val(sParam)
                Case "ZuschnittMass" : SSKvs(piStdPtr).eAbrundWert = Val(sParam)
                Case "Rasterzeile"
                    ' iZeile counts the raster rows of this block and is copied to iRanz at the
                    ' closing tag only while iRanz is still 0, so a count set earlier is kept.
                    iZeile += 1 'Hochzaehlen ,dass nicht doppelte Rasterzeilen eingelesen werden.
                    Call STDK_VerstaerkungFormel_Rasterzeile(piStdPtr)
                Case "/VerstaerkungsprofilFormel"
                    If SSKvs(piStdPtr).iRanz = 0 Then
                        SSKvs(piStdPtr).iRanz = iZeile
                    End If
                    Exit Do
                Case Else
            End Select
        Loop
        'Serviceaufruf beenden
        Call STDK_Service_Close(sLoadParameter)
        csFehlerzeile = iProcLokFehlZeile
        Return n
    End Function

    ''' <summary>
    ''' Appends one formula row to SSKvsf, links it into the profile's list and reads its values
    ''' until "/Kammerzeile". piIdxf must hold the previous last row or 0 and returns the new row's
    ''' index; pbFormelOk is only ever set to True here, so the caller resets it.
    ''' </summary>
    Public Sub STDK_VerstaerkungFormel_Kammerzeile(ByRef psVerb As String,
                                                   ByRef piStdPtr As Short,
                                                   ByRef pyLageKammer As Byte,
                                                   ByRef piIdxf As Short,
                                                   ByRef piOffSet As Short,
                                                   ByRef pbFormelOk As Boolean)
        '-------------------------------------------------------------------------------
        'Aufgabe: einlesen einer Kammerzeile einer Verstaerkungsformel
        '-------------------------------------------------------------------------------
        Dim iProcLokFehlZeile As Integer
        Dim N As Byte
        Dim sName, sSave, sParam As String
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        iProcLokFehlZeile = csFehlerzeile : csFehlerzeile = 6023244
        'Pointer initialisieren
        SSKz.iVsFormel += 1
        ' SSKz.iVsFormel is the upper bound of SSKvsf, so the new row is always the last element
        ' of the array.
        ReDim Preserve SSKvsf(SSKz.iVsFormel)
        Initialize(SSKvsf)
        SSKvsf(SSKz.iVsFormel).sVerbKz = psVerb
        SSKvsf(SSKz.iVsFormel).sVstVar = CSaftmerk.sVstVar
        ' The first row of a profile becomes the list head; later rows are hooked to the row in
        ' piIdxf, the list tail passed in by the caller.
        If SSKvs(piStdPtr).iPtrFormel = 0 Then
            SSKvs(piStdPtr).iPtrFormel = SSKz.iVsFormel
        Else
            If piIdxf > 0 Then SSKvsf(piIdxf).iPtrFormel = SSKz.iVsFormel
        End If
        piIdxf = SSKz.iVsFormel 'Index gemerkt
        'sprungverteiler initialisieren
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            'ProfilkammerIndex
            Select Case sName
                Case "Kammer"
                    ' The chamber position is the offset plus the read number, e.g. offset 4 and
                    ' Kammer 2 give 6; only this sum is compared with pyLageKammer.
                    N = piOffSet + Val(sParam)
                    SSKvsf(piIdxf).yLageKammer = N
                    If pyLageKammer = N Then pbFormelOk = True
                Case "Formel"
                    ' Formula names map to fixed codes: LM 1, LM+GF 2, LM+FF 3, LM+GP 6, AM or ###
                    ' 7, VS 8, VG 9; any other name leaves yFormel unchanged.
                    Select Case sParam
                        Case "LM" : SSKvsf(piIdxf).yFormel = 1
                        Case "LM+GP" : SSKvsf(piIdxf).yFormel = 6
                        Case "LM+GF" : SSKvsf(piIdxf).yFormel = 2
                        Case "LM+FF" : SSKvsf(piIdxf).yFormel = 3
                        Case "VS" : SSKvsf(piIdxf).yFormel = 8
                        Case "VG" : SSKvsf(piIdxf).yFormel = 9
                        Case "AM", "###" : SSKvsf(piIdxf).yFormel = 7
                        Case Else
                    End Select
                Case "Mass" : SSKvsf(piIdxf).eWert = Val(sParam)
                Case "Anschnitt" : SSKvsf(piIdxf).sAnschnitt = GetChar(sParam)
                ' Both flags become True only for the exact text "1"; any other value, including
                ' "0" or empty, gives False.
                Case "RasterAuswerten" : SSKvsf(piIdxf).bRasterAuswerten = sParam = "1"
                Case "ZuschnittRunden" : SSKvsf(piIdxf).bZuschnittAbrunden = sParam = "1"
                Case "/Kammerzeile" : Exit Do
                Case Else
            End Select
        Loop
        csFehlerzeile = iProcLokFehlZeile
    End Sub

    ''' <summary>
    ''' Appends one raster row to SSKvsr and reads its size and order code until "/Rasterzeile".
    ''' lRptr keeps the index of the profile's first raster row and later calls leave it unchanged;
    ''' the rows are appended in reading order.
    ''' </summary>
    Public Sub STDK_VerstaerkungFormel_Rasterzeile(ByRef piStdPtr As Short)
        '-------------------------------------------------------------------------------
        'Aufgabe: einlesen einer Rasterzeile einer Verstaerkungsformel
        '-------------------------------------------------------------------------------
        Dim iProcLokFehlZeile As Integer
        Dim sName, sSave, sParam As String
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        iProcLokFehlZeile = csFehlerzeile : csFehlerzeile = 6023246
        'Pointer initialisieren
        SSKz.iVsRaster += 1
        ReDim Preserve SSKvsr(SSKz.iVsRaster)
        Initialize(SSKvsr)
        If SSKvs(piStdPtr).lRptr = 0 Then SSKvs(piStdPtr).lRptr = SSKz.iVsRaster
        'sprungverteiler initialisieren
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            Select Case sName
                Case "Mass" : SSKvsr(SSKz.iVsRaster).lRasterWert = Val(sParam) '1999.09.13 ab sofort Raster über Integer 
                Case "Bestellkode" : SSKvsr(SSKz.iVsRaster).sBestellkode = sParam
                Case "/Rasterzeile" : Exit Do
                Case Else
            End Select
        Loop
        csFehlerzeile = iProcLokFehlZeile
    End Sub

    ''' <summary>
    ''' Returns the index in SSKvshp of table pyVsTabNr for profile piPtrProf under the current
    ''' sVstVar, loading it when it is not yet present, or 0 if neither found nor read. With
    ''' pbServiceAufruf the data come from a service stream opened here; otherwise the caller's
    ''' stream must already be positioned on the table block.
    ''' </summary>
    Public Function STDK_VerstTab(ByRef piPtrProf As Short, _
                                  ByRef pyVsTabNr As Byte, _
                                  Optional ByRef pbServiceAufruf As Boolean = False) As Short
        '---------------------------------------------------------------------------------
        'Fkt/Sub-Aufruf bei: BerechneVS, STDK_VerstaerkungsprofilFilterKz, STDK_Zusatzmass
        'Fkt/Sub-Aufrufe   : STDK_HoleDaten, STDK_Service_Open, STDK_VerstTab_Datenzeile
        '                  : STDK_Service_Close
        'Aufgabe           : Einlesen der Verstärkungstabelle eines Hauptprofils
        '---------------------------------------------------------------------------------
        Dim iProcLokFehlZeile As Integer
        Dim iServiceFehler As Short
        Dim iHauptIndex, iParastart, iHpIndex As Short
        Dim sName, sSave, sParam As String
        Dim iAnzHp(2) As Short
        Dim sParamName() As String
        Dim sLoadParameter As String
        Dim bGeladen As Boolean
        '
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        sLoadParameter = String.Empty
        iProcLokFehlZeile = csFehlerzeile : csFehlerzeile = 6023248
        'Variable initialisieren
        STDK_VerstTab = 0
        'Übereinstimmunng suchen, falls vorhanden ist Tabelle geladen
        For iHauptIndex = 1 To SSKz.iVsHp
            If SSKvshp(iHauptIndex).iPtrHp = piPtrProf And _
               SSKvshp(iHauptIndex).yVsTabNr = pyVsTabNr And _
               SSKvshp(iHauptIndex).sVstVar = CSaftmerk.sVstVar Then
                STDK_VerstTab = iHauptIndex
                If pbServiceAufruf = True Then csFehlerzeile = iProcLokFehlZeile : Exit Function
                bGeladen = True : Exit For
            End If
        Next iHauptIndex

        If pbServiceAufruf = True Then
            'Serviceaufruf ausfuehren
            ReDim sParamName(1)
            Initialize(sParamName, String.Empty)
            'Serviceparameter festsetzen
            With SSKhp(SSKhpv(piPtrProf).iPtrHP)
                STDK_ParameterHinzu(.sKbez, iParastart, sParamName)
                STDK_ParameterHinzu(CStr(pyVsTabNr), iParastart, sParamName)
            End With
            'Bei Art (vergleich mit Werten aus VB-Service-Konstanten !!!
            'Suchmodus 27, Art 16 (Verstaerkungstabelle ist immer Profilkammer)
            'Serviceaufruf ausfuehren
            Call STDK_Service_Open(27, 16, String.Empty, iParastart, sParamName, sLoadParameter, iServiceFehler, 0, "", "")
            If iServiceFehler Then 'Servicefehler aufnehmen
                ' A fault entry is recorded and the function returns 0, because in service mode a
                ' table found above has already returned.
                Call ALLG_FEHL_aufnehmen(2, 7005, 12, String.Empty, iServiceFehler, False) : csFehlerzeile = iProcLokFehlZeile : Exit Function
            End If
        End If
        ' iAnzHp counts data rows separately for the Breite section (1) and the Hoehe section (2).
        iAnzHp(1) = 0 : iAnzHp(2) = 0
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            If bGeladen = True Then
                If sName = "/Verstaerkungstabelle" Then Exit Do
            Else
                Select Case sName
                    ' Each Nr starts a new table record tied to piPtrProf and the current sVstVar,
                    ' and its index becomes the return value.
                    Case "Nr"
                        SSKz.iVsHp += 1
                        ReDim Preserve SSKvshp(SSKz.iVsHp)
                        Initialize(SSKvshp)
                        SSKvshp(SSKz.iVsHp).sVstVar = CSaftmerk.sVstVar 'dynmamische VForlage aufnehmen
                        SSKvshp(SSKz.iVsHp).yVsTabNr = Val(sParam)
                        SSKvshp(SSKz.iVsHp).iPtrHp = piPtrProf
                        STDK_VerstTab = SSKz.iVsHp
                    Case "Breite" : iHpIndex = 1
                    Case "Hoehe" : iHpIndex = 2
                    Case "Datenzeile"
                        ' Each data row appends one SSKvshpmass record, and the table's iPtr for
                        ' the current section points to that section's first row. Example: three
                        ' Breite rows then two Hoehe rows give iPtr(1) at the first and iPtr(2) at
                        ' the fourth new record, with counts 3 and 2.
                        iAnzHp(iHpIndex) += 1
                        SSKz.iVsHpMass += 1
                        ReDim Preserve SSKvshpmass(SSKz.iVsHpMass)
                        Initialize(SSKvshpmass)
                        If iAnzHp(iHpIndex) = 1 Then 'nur anlegen bei der ersten Dzeile bei Breite und Hoehe
                            SSKvshp(SSKz.iVsHp).iPtr(iHpIndex) = SSKz.iVsHpMass
                        End If
                        Call STDK_VerstTab_Datenzeile()
                    Case "/Verstaerkungstabelle"
                        ' The counts reach the table record only at the closing tag; if the stream
                        ' ends first, they are not written.
                        SSKvshp(SSKz.iVsHp).iAnz(1) = iAnzHp(1)
                        SSKvshp(SSKz.iVsHp).iAnz(2) = iAnzHp(2)
                        Exit Do
                    Case Else
                End Select
            End If
        Loop
        'Serviceaufruf beenden
        If pbServiceAufruf = True Then Call STDK_Service_Close(sLoadParameter)
        csFehlerzeile = iProcLokFehlZeile
    End Function

    ''' <summary>
    ''' Fills the SSKvshpmass record at SSKz.iVsHpMass, which STDK_VerstTab has just appended, until
    ''' "/Datenzeile".
    ''' </summary>
    Public Sub STDK_VerstTab_Datenzeile()
        '----------------------------------------------------------------------------------
        'Fkt/Sub-Aufruf bei: STDK_VerstTab
        'Fkt/Sub-Aufrufe   : STDK_HoleDaten, STDK_Verstaerkung
        'Aufgabe           : Einlesen einer Datenzeile der Verstärkungstabelle
        '----------------------------------------------------------------------------------
        Dim iProcLokFehlZeile As Integer
        Dim sName, sSave, sParam, sProfilName As String
        sName = String.Empty
        sSave = String.Empty
        sParam = String.Empty
        sProfilName = String.Empty
        iProcLokFehlZeile = csFehlerzeile : csFehlerzeile = 6023250
        'sprungverteiler initialisieren
        Do Until EOF_C()
            sSave = Input_C()
            Call STDK_HoleDaten(sSave, sName, sParam)
            Select Case sName
                Case "Mass" : SSKvshpmass(SSKz.iVsHpMass).lMass = Val(sParam)
                Case "AufbauNr" : SSKvshpmass(SSKz.iVsHpMass).iAufbauNr = Val(sParam)
                Case "Lage" : SSKvshpmass(SSKz.iVsHpMass).yLage = Val(sParam)
                Case "BezugKammer" : SSKvshpmass(SSKz.iVsHpMass).yLageKammer = Val(sParam)
                ' The profile name is only kept locally, so Profil must come before Verstaerkung
                ' in the block; the lookup uses whatever name was read so far, the empty string if
                ' none.
                Case "Profil" : sProfilName = sParam
                ' The value returned by STDK_Verstaerkung for that name, called with False, is
                ' stored as the row's profile pointer.
                Case "Verstaerkung" : SSKvshpmass(SSKz.iVsHpMass).iPtrProf = STDK_Verstaerkung(sProfilName, False)
                Case "/Datenzeile" : Exit Do
                Case Else
            End Select
        Loop
        csFehlerzeile = iProcLokFehlZeile
    End Sub

End Module
