' Reads keyed text records from an input stream and stores them in shared arrays. The stored data
' covers print texts and price groups of a base execution, profile variants, variant numbers, a
' material price, and connector profiles with their general data and dimensions. The top-level
' routines open a numbered service with STDK_Service_Open, read its records through EOF_C, Input_C
' and STDK_HoleDaten, and close it with the handle the open returned. The sub-record readers
' continue on whatever stream is already open and stop at their closing key. Lookups check the
' in-memory arrays first and append entries only for data not yet held. Every routine saves
' csFehlerzeile, sets its own marker and restores the saved value on each exit path.
Imports System.Math
Imports System.String
Imports Telbetra.Construction.Data.TypeKonverter
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Construction.Generated
Imports Telbetra.Construction.Text
Partial Public Module erf110n
    ' ----------------------------------------------------------------
  ' Ausführungsdaten Beschichter der Grundausführung (GRDAUSF.PRF)
  Public Sub STDK_GrdAusfDaten_AusfDaten_Beschichter(piLage As Short)
    ' Saves the caller's marker so it can be restored at the end; the same restore pattern appears
    ' in every routine below.
    Dim cserror As Integer = csFehlerzeile
    csFehlerzeile = 6023370
    Dim csSchl = String.Empty
    Dim csInhalt = String.Empty
    Dim csVorl = String.Empty

    ' Reads from the stream that is already open, so it must be called while positioned inside the
    ' base execution record; it ends at end of input or at a "/Sonder" or "/Fremd" key.
    Do While EOF_C() = False
      csVorl = Input_C()
      ' Splits the read line into a key (csSchl) and its content (csInhalt), which the Select
      ' below dispatches on.
      STDK_HoleDaten(csVorl, csSchl, csInhalt)

      Select Case csSchl
        Case "Drucktext1"
          ' piLage 0 writes the outer (Aussen) text slot and any other value writes the inner
          ' (Innen) slot; Drucktext1 and Drucktext2 go to index 0 and 1 respectively.
          If piLage = 0 Then
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(0) = csInhalt
          Else
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(0) = csInhalt
          End If

        Case "Drucktext2"
          If piLage = 0 Then
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(1) = csInhalt
          Else
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(1) = csInhalt
          End If

        Case "Drucktextvar1"
          If piLage = 0 Then
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextVarAussen(0) = csInhalt
          Else
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextVarInnen(0) = csInhalt
          End If

        Case "Drucktextvar2"
          If piLage = 0 Then
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextVarAussen(1) = csInhalt
          Else
            Public50.SSKausfGrd(SSKz.iAusfGrd).sDruckTextVarInnen(1) = csInhalt
          End If

        Case "PreisGrpPrf"
          Public50.SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrf = csInhalt

        Case "PreisGrpOberflPrf"
          Public50.SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrfOberfl = csInhalt

        Case "PreisGrpBeschichterPrf"
          ' Unlike the print texts, piLage is used directly as the array index here, so it must
          ' lie within the bounds of sPrGrpPrfAusfvar.
          Public50.SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrfAusfvar(piLage) = csInhalt

        Case "/Sonder", "/Fremd"
          Exit Do

      End Select
    Loop

    csFehlerzeile = cserror
  End Sub

  '******************************************************************************
  ' Funktion : Nummer der Profilvariante zur Grundausführung
  ' Datum    : 30.07.96
  '
  ' Datei    : GRDAUSF.PRF
  ' Satzname : /PROFILVARIANTE
  ' Schlüssel: "PROFIL"
  '******************************************************************************
  Public Function STDK_GrdAufdVariante(ByVal psProf As String) As Short
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023374

    Dim csSchl = String.Empty,
     csInhalt = String.Empty,
     csVorl = String.Empty,
     csProfil = String.Empty
    Dim x As Short, iPtr As Short = 0, iCtr As Short, errcode As Short

    ' Cache lookup: on the first entry whose sKbez equals psProf, its index is returned at once
    ' and no service is opened.
    For x = 1 To SSAz.iAufdVar
      If SSAgrdaufdvar(x).sKbez = psProf Then            ' Grundausführungsnummer?
        iPtr = x
        csFehlerzeile = cserror
        Return iPtr
      End If
    Next x

    ' Evaluates to 2 + 131072 = 131074 and is passed unchanged as the operation code to the open
    ' call.
    Dim opcode As Integer = 2 + 16 * 8192                       ' Btrieve-Operationscode
    Dim csparameter(1) As String
    Initialize(csparameter, String.Empty)
    STDK_ParameterHinzu(psProf, iCtr, csparameter)
    STDK_Service_Open(18, opcode, String.Empty, iCtr, csparameter, csVorl, errcode, 0, "", "")   ' Profilvarianten öffnen
    ' On a failed open the error is always logged as type 2, and also as type 4 when xiProgramm =
    ' 1 and xbLesenPos is set; the function then returns its default of 0.
    If errcode Then
      ALLG_FEHL_aufnehmen(2, 2001, 12, psProf, errcode, False)  ' Fehlerschreiben
      If xiProgramm = 1 And xbLesenPos Then
        ALLG_FEHL_aufnehmen(4, 2001, 12, psProf, errcode, False)
      End If
      csFehlerzeile = cserror
      Exit Function
    End If

    Do While Not EOF_C()
      csProfil = Input_C()
      STDK_HoleDaten(csProfil, csSchl, csInhalt)
      ' Each "Profilvariante" key appends a new entry tagged with psProf. iPtr ends as the last
      ' appended index, or 0 if none arrived. Example: with 3 cached entries and two matching
      ' lines, entries 4 and 5 are added and 5 is returned; a later call for the same profile hits
      ' entry 4 first in the cache loop.
      If csSchl = "Profilvariante" Then
        SSAz.iAufdVar += 1
        ReDim Preserve SSAgrdaufdvar(SSAz.iAufdVar)
        Initialize(SSAgrdaufdvar)
        SSAgrdaufdvar(SSAz.iAufdVar).sKbez = psProf
        SSAgrdaufdvar(SSAz.iAufdVar).sProfVariante = csInhalt
        iPtr = SSAz.iAufdVar
      End If
    Loop
    STDK_Service_Close(csVorl)
    csFehlerzeile = cserror
    Return iPtr
  End Function

  '******************************************************************************
  ' Funktion : Abfrage der Variante aus der Datei PROFLVAR.PRF
  ' Datum    : 04.01.96
  '
  ' Datei    : PROFLVAR.PRF
  ' Satzname : /PROFILVARIANTE
  ' Schlüssel: "PROFIL"
  '******************************************************************************
  Public Function STDK_ProfilAusVariante(psVariante As String) As String
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023360

    Dim csProfil As String = String.Empty
    Dim csSchl = String.Empty
    Dim csInhalt = String.Empty
    Dim csVorl = String.Empty
    Dim iCtr As Short, errcode As Short

    ' The result starts empty, and an empty string is also what callers get when the open fails.
    STDK_ProfilAusVariante = ""
    Dim csparameter(1) As String
    Initialize(csparameter, String.Empty)
    STDK_ParameterHinzu(psVariante, iCtr, csparameter)


    ' csProfil receives the handle from the open and is the value handed back to
    ' STDK_Service_Close below.
    STDK_Service_Open(19, 0, String.Empty, iCtr, csparameter, csProfil, errcode, 0, "", "")   ' Profilauswahl öffnen
    If errcode Then
      ALLG_FEHL_aufnehmen(2, 2001, 12, psVariante, errcode, False)  ' Fehlerschreiben
      If xiProgramm = 1 And xbLesenPos Then
        ALLG_FEHL_aufnehmen(4, 2001, 12, psVariante, errcode, False)
      End If

      csFehlerzeile = cserror
      Exit Function
    End If

    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)
      ' If several "Profil" keys occur, the last one wins because each assignment overwrites the
      ' previous result.
      If csSchl = "Profil" Then
        STDK_ProfilAusVariante = csInhalt
      End If
    Loop
    STDK_Service_Close(csProfil)
    csFehlerzeile = cserror
  End Function

  '******************************************************************************
  ' Funktion : Zuordnen der Variantennummern zu den Profilvarianten
  ' Datum    : 15.08.96
  '
  ' Datei    : PROFLVAR.PRF
  ' Satzname : /DATEN
  ' Schlüssel: "VARIANTENNR"
  '******************************************************************************
  Public Sub STDK_ProfilVariantenNummern()
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023362
    Dim i As Short, iCtr As Short, errcode As Short
    Dim csVorl As String = String.Empty
    Dim csProfil = String.Empty
    Dim csSchl = String.Empty
    Dim csInhalt = String.Empty
    Dim bFelderFehlen As Boolean = False

    ' The service is opened only if at least one entry in SSKhpv(1..iHpVar) still has a negative
    ' iVarNr; otherwise the routine returns without I/O.
    For i = 1 To SSKz.iHpVar                            ' Profile durchlaufen
      If SSKhpv(i).iVarNr < 0 Then                     ' Varianten-Nummer neu bestimmen
        bFelderFehlen = True
        Exit For
      End If
    Next i
    If bFelderFehlen = False Then
      csFehlerzeile = cserror
      Exit Sub
    End If

    Dim csparameter(1) As String
    Initialize(csparameter, String.Empty)
    STDK_Service_Open(9, 0, String.Empty, iCtr, csparameter, csProfil, errcode, 0, "", "")   ' Profilvarianten öffnen
    If errcode Then
      ' Unlike the other routines, an open failure is logged only when xiProgramm = 1, and then
      ' only as type 4.
      If xiProgramm = 1 Then        ' Nur bei Reduziert Fehlermeldung
        ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, errcode, False)        ' Fehlerschreiben
      End If
      csFehlerzeile = cserror
      Exit Sub
    End If

    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)
      ' Each "Daten" record is consumed by the helper up to its "/Daten" key, so this loop only
      ' sees the keys between records.
      If csSchl = "Daten" Then STDK_ProfilVariantenNummern_Daten()
    Loop
    STDK_Service_Close(csProfil)
    csFehlerzeile = cserror
  End Sub

  '******************************************************************************
  ' Funktion : Zuordnen der Variantennummern zu den Profilvarianten
  ' Datum    : 15.08.96
  '
  ' Datei    : PROFLVAR.PRF
  ' Satzname : /DATEN
  ' Schlüssel: "VARIANTENNR"
  '******************************************************************************
  Public Sub STDK_ProfilVariantenNummern_Daten()
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023364
    Dim iCtr2 As Short
    Dim sKbez As String = String.Empty
    Dim sInhalt = String.Empty
    Dim csVorl = String.Empty
    Dim csInhalt = String.Empty

    ' Keys must arrive in order: a "Profilvariante" line names the profile, and the following
    ' "Variantennr" line applies to that name until the next "Profilvariante".
    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, sInhalt, csInhalt)
      Select Case sInhalt
        Case "Profilvariante" : sKbez = csInhalt
        Case "Variantennr"
          ' Assigns the number to every SSKhpv entry with a matching sKbez, including entries
          ' whose iVarNr was already non-negative. Val reads the leading numeric part, so "12" and
          ' "12x" both give 12, and a non-numeric text gives 0.
          For iCtr2 = 1 To SSKz.iHpVar
            If SSKhpv(iCtr2).sKbez = sKbez Then
              SSKhpv(iCtr2).iVarNr = Val(csInhalt)
            End If
          Next iCtr2
        Case "/Daten" : Exit Do
      End Select
    Loop
    csFehlerzeile = cserror
  End Sub

  '******************************************************************************
  ' Funktion : Abfrage Preis des aktuellen Profiles und Materialnummer
  '******************************************************************************
  Public Sub STDK_MaterialPreis(ByRef pePreis As Single,
                                ByRef psMaterialNummer As String)
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023366

    Dim csFehler = String.Empty
    Dim csProfil = String.Empty
    Dim csVorl = String.Empty
    Dim csSchl = String.Empty
    Dim csInhalt = String.Empty
    Dim errcode As Short, ecode As Short
    Dim bValid As Boolean

    ' MaterialNummer und Preis abfragen
    Dim csparameter(1) As String
    Initialize(csparameter, String.Empty)
    ' Opened with no parameters (count 0), so the service answers for its current context rather
    ' than for a profile passed here.
    STDK_Service_Open(18, 0, String.Empty, 0, csparameter, csProfil, errcode, 0, "", "")
    If errcode Then
      If xiProgramm = 1 Then
        ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, errcode, False)
      Else
        ALLG_FEHL_aufnehmen(2, 7007, 12, String.Empty, errcode, False)
      End If
      ' The same reset of SSKz.iAktAusfProf and SSKaktausfprof happens on the error path and at
      ' the normal end, so callers always find them cleared after this call.
      SSKz.iAktAusfProf = 0
      ReDim SSKaktausfprof(1)
      Initialize(SSKaktausfprof)
      csFehlerzeile = cserror
      Exit Sub
    End If

    ' The result counts as valid unless a "Valid" key arrives with content other than "1". If
    ' "Preis" or "MaterialNr" are absent, the ByRef arguments keep the caller's values.
    bValid = True
    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)
      Select Case csSchl
        Case "Preis" : pePreis = Val(csInhalt)
        Case "MaterialNr" : psMaterialNummer = csInhalt
        Case "Valid" : bValid = (csInhalt = "1")
        Case "ErrorMsg" : csFehler = csInhalt
      End Select
    Loop
    ' The service's "ErrorMsg" text is logged under error 550 and evaluated immediately through
    ' ALLG_FEHL_auswerten.
    If bValid = False Then
      ALLG_FEHL_aufnehmen(2, 550, 0, csFehler, -9999, False)
      ecode = 0 : ALLG_FEHL_auswerten(ecode)
    End If

    SSKz.iAktAusfProf = 0
    ' ReDim with upper bound 1 creates a fresh array with indices 0 and 1, discarding the previous
    ' contents.
    ReDim SSKaktausfprof(1)
    Initialize(SSKaktausfprof)
    STDK_Service_Close(csProfil)
    csFehlerzeile = cserror
  End Sub

  '******************************************************************************
  ' Funktion : Testen ob das Profil ein Verbinderprofil ist
  ' Datum    : 20.07.94
  '
  ' Datei    : GRDAUSF.PRF
  ' Satzname : /VERBINDERPROFIL
  ' Schlüssel: "PROFIL"
  '******************************************************************************
  Public Function STDK_Verbinderprofil(ByRef psProf As String, Optional ByRef pbServiceAufruf As Boolean = False) As Short
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023368

    Dim csProfil = String.Empty,
      csSchl = String.Empty,
      csInhalt = String.Empty,
      csVorl = String.Empty
    Dim x As Short, iPtr As Short = 0, iCtr As Short, errcode As Short, iIdx As Short
    Dim bGefunden As Boolean = False

    ' Cache lookup in SSAverbprof(1..iVbProf). In service mode a hit returns at once. Otherwise a
    ' hit only sets bGefunden, so the loop below skips the rest of the record and returns the
    ' cached index.
    For x = 1 To SSAz.iVbProf
      If SSAverbprof(x).sKbez = psProf Then            ' Profilnummer?
        iPtr = x
        If pbServiceAufruf Then             ' Service vor Suchproz.
          STDK_Verbinderprofil = iPtr
          csFehlerzeile = cserror
          GoTo ExitFunction_STDK_Verbinderprofil
        End If

        bGefunden = True
        Exit For
      End If
    Next x
    ' Without pbServiceAufruf nothing is opened or closed here; the record is read from the stream
    ' the caller already has open.
    If pbServiceAufruf = False Then GoTo suchproz

    Dim csparameter(1) As String
    Initialize(csparameter, String.Empty)
    STDK_ParameterHinzu(psProf, iCtr, csparameter)
    STDK_Service_Open(41, 0, String.Empty, iCtr, csparameter, csProfil, errcode, 0, "", "")   ' Profilvarianten öffnen
    If errcode Then
      ALLG_FEHL_aufnehmen(2, 7001, 12, String.Empty, errcode, False)     ' Fehlerschreiben
      ' On this path the profile was not in the cache, so iPtr is still 0 and 0 is returned.
      STDK_Verbinderprofil = iPtr
      csFehlerzeile = cserror
      GoTo ExitFunction_STDK_Verbinderprofil
    End If

suchproz:
    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)

      ' Once the profile is known or marked missing, the remaining keys of the record are
      ' discarded up to "/VerbinderProfil", so the stream ends up positioned after this record.
      If bGefunden Then     ' Profil schon bekannt
        ' -> Suche nach Ende
        If csSchl = "/VerbinderProfil" Then Exit Do

      Else                          ' Profil neu
        Select Case csSchl
          Case "Allg"
            ' If the general data names a Kbez already held, the helper drops the just-appended
            ' slot and reports the existing index. psProf is ByRef, so the caller sees the stored
            ' Kbez in both branches.
            STDK_Verbinderprofil_Allg(iIdx)
            If iIdx > 0 Then        ' Profil schon vorhanden !
              bGefunden = True
              psProf = SSAverbprof(iIdx).sKbez
              iPtr = iIdx
            Else
              psProf = SSAverbprof(SSAz.iVbProf).sKbez
            End If

          Case "Masse" : STDK_Verbinderprofil_Masse()
          Case "Ausfuehrung" : STDK_Verbinderprofil_Ausfuehrung()
          ' Masse, Ausfuehrung, Zusatzprofile and Zeiten all write into the last slot
          ' SSAz.iVbProf, so they rely on an "Exist" key having appended that slot earlier in the
          ' record.
          Case "Zusatzprofile" : STDK_ZusatzprofileZumProfil(SSAverbprof(SSAz.iVbProf).iZptr, SSAverbprof(SSAz.iVbProf).iZanz)
          Case "Zeiten" : STDK_Zeiten(SSAverbprof(SSAz.iVbProf).iTptr, SSAverbprof(SSAz.iVbProf).iTanz)
          Case "/VerbinderProfil" : Exit Do
          Case "Exist"
            ' "0" logs error 7001 with code 104 (also as type 4 for xiProgramm = 1 with xbLesenPos
            ' or a non-empty csanzeige) and sets bGefunden, so the rest of the record is skipped
            ' and iPtr stays 0.
            If csInhalt = "0" Then
              ALLG_FEHL_aufnehmen(2, 7001, 12, psProf, 104, False)     ' Fehlerschreiben
              If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
                ALLG_FEHL_aufnehmen(4, 7001, 12, psProf, 104, False)
              End If

              bGefunden = True
            Else
              ' Any other "Exist" content appends a new slot, which the following subsections fill
              ' and whose index becomes the return value.
              SSAz.iVbProf += 1
              ReDim Preserve SSAverbprof(SSAz.iVbProf)
              Initialize(SSAverbprof)
              iPtr = SSAz.iVbProf
            End If
        End Select
      End If
    Loop
    ' The close is paired with the open, which happens only in service mode.
    If pbServiceAufruf Then
      STDK_Service_Close(csProfil)
    End If

    STDK_Verbinderprofil = iPtr
    csFehlerzeile = cserror
ExitFunction_STDK_Verbinderprofil:
  End Function

  '******************************************************************************
  ' Funktion : Abspeichern der allgemeinen Daten des Verbinderprofils
  ' Datum    : 20.07.94
  '
  ' Datei    : GRDAUSF.PRF
  ' Satzname : /VERBINDERPROFIL/ALLG
  ' Schlüssel: "AKTIV", "KBEZ", "BEZ", "ONLINE", "KENNUNG", "TYPNR", "MENGENEINH"
  '******************************************************************************
  Public Sub STDK_Verbinderprofil_Allg(ByRef piIdx As Short)
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023370

    Dim csSchl = String.Empty,
     csInhalt = String.Empty,
     csVorl = String.Empty
    Dim x As Short

    ' 0 tells the caller that no duplicate was found; a positive value is the index of an earlier
    ' entry with the same Kbez.
    piIdx = 0
    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)

      Select Case csSchl
        Case "Aktiv"
          If csInhalt = "0" Then
            If xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then
              ' Nur Reduziert
            End If
          End If

        Case "Kbez"
          ' Only entries 1..iVbProf-1 are compared, skipping the slot just appended for this
          ' record. Example: with iVbProf = 5 and a match at entry 2, the count drops to 4 and 2
          ' is returned before "/Allg" is read; the caller then skips the remaining keys.
          For x = 1 To SSAz.iVbProf - 1
            If SSAverbprof(x).sKbez = csInhalt Then
              SSAz.iVbProf -= 1            ' Verbinderprofil löschen
              piIdx = x
              csFehlerzeile = cserror
              Exit Sub
            End If
          Next x
          SSAverbprof(SSAz.iVbProf).sKbez = csInhalt

        Case "Bez" : SSAverbprof(SSAz.iVbProf).sBez = csInhalt
        Case "Online" : SSAverbprof(SSAz.iVbProf).sOnline = csInhalt
        Case "Kennung" : SSAverbprof(SSAz.iVbProf).sKennung = csInhalt
        Case "TypNr" : SSAverbprof(SSAz.iVbProf).iTypNr = Val(csInhalt)
        ' A unit value of 1 maps to yEinheit 1, and every other value, including non-numeric text
        ' read as 0, maps to 5.
        Case "MengenEinh" : If Val(csInhalt) = 1 Then SSAverbprof(SSAz.iVbProf).yEinheit = 1 Else SSAverbprof(SSAz.iVbProf).yEinheit = 5

        ' Bestellsatz
        Case "BestKode" : SSAverbprof(SSAz.iVbProf).sBestellkode = csInhalt
        Case "EanKode" : SSAverbprof(SSAz.iVbProf).sEankode = csInhalt
        Case "Drucktext1" : SSAverbprof(SSAz.iVbProf).sDruckText(0) = csInhalt
        Case "Drucktext2" : SSAverbprof(SSAz.iVbProf).sDruckText(1) = csInhalt

        Case "OptiKalk" : SSAverbprof(SSAz.iVbProf).iOptiKalk = Val(csInhalt)

        ' True only when the content is exactly "1".
        Case "VerbinderSet" : SSAverbprof(SSAz.iVbProf).bSetAuswertung = csInhalt = "1"

        Case "ProfGewKlasse"                                     ' Profilgewichtung
          ' Stores the index of the first SSAgewicht entry whose sKey matches; if none matches,
          ' iPtrGewKl keeps its previous value.
          For x = 1 To SSAz.iGewicht
            If SSAgewicht(x).sKey = csInhalt Then
              SSAverbprof(SSAz.iVbProf).iPtrGewKl = x
              Exit For
            End If
          Next x
        Case "/Allg" : Exit Do
      End Select
    Loop

    csFehlerzeile = cserror
  End Sub
  ' ----------------------------------------------------------------
  ' Funktion : Profil-Masse des Verbinderprofils speichern
  Public Sub STDK_Verbinderprofil_Masse()
    Dim cserror As Integer = csFehlerzeile : csFehlerzeile = 6023372

    Dim csSchl = String.Empty, csInhalt = String.Empty, csVorl = String.Empty

    ' Each dimension is converted with Val into the last slot SSAz.iVbProf, and the loop ends at
    ' "/Masse" or at end of input.
    Do While Not EOF_C()
      csVorl = Input_C()
      STDK_HoleDaten(csVorl, csSchl, csInhalt)

      Select Case csSchl
        Case "Breite" : SSAverbprof(SSAz.iVbProf).eBreite = Val(csInhalt)
        Case "InnenBreite" : SSAverbprof(SSAz.iVbProf).eBrI = Val(csInhalt)
        Case "Dicke" : SSAverbprof(SSAz.iVbProf).eDicke = Val(csInhalt)
        Case "Gewicht" : SSAverbprof(SSAz.iVbProf).eKgLfm = Val(csInhalt)
        Case "Laenge" : SSAverbprof(SSAz.iVbProf).eLg = Val(csInhalt)
        Case "/Masse" : Exit Do
      End Select
    Loop
    csFehlerzeile = cserror
  End Sub

End Module
