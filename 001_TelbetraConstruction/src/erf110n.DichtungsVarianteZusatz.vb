' Reads tagged lines from a sequential input (EOF_C and Input_C, each line split into label and
' value by STDK_HoleDaten) and stores the values in shared global arrays such as SSAbestnrVor,
' SSKhpvix, SSAdaemmzone, SSKausf and SSKdivarzus. Some routines open a numbered service with
' STDK_Service_Open, read its output until end of input and then close it. Others run while a
' caller's read loop is inside a block: they consume lines up to the matching closing tag, so they
' must be called right after the opening label. Every routine saves csFehlerzeile, sets its own
' code and restores the old value on every exit. Counters in SSAz and SSKz hold the last used
' index of 1-based arrays, which grow by one element with ReDim Preserve for each new record.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Extensions
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility

Partial Module erf110n

    ''' <summary>
    ''' Fills the already selected entry SSAbestnrVor(SSAz.iBestVor), so the caller must set
    ''' SSAz.iBestVor first. Numbers go through Val, which reads leading digits only ("12mm" gives
    ''' 12, an empty value gives 0), before CShort narrows the result.
    ''' </summary>
    Public Sub STDK_BestellNrGenerierung_AusfTab_Vorschrift()

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023408

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        ' Reading stops at "/Vorschrift" or at end of input, whichever comes first; unknown labels
        ' are skipped.
        Do Until EOF_C()
            sLine = Input_C()
            Call STDK_HoleDaten(sLine, sLabel, sValue)
            Select Case sLabel
                Case "Segmentlg"
                    SSAbestnrVor(SSAz.iBestVor).iSegmentLg = CShort(Val(sValue))
                Case "Marke"
                    SSAbestnrVor(SSAz.iBestVor).iMarke = CShort(Val(sValue))
                Case "Ausrichtung"
                    SSAbestnrVor(SSAz.iBestVor).iAusrichtung = CShort(Val(sValue))
                Case "Von"
                    SSAbestnrVor(SSAz.iBestVor).iVon = CShort(Val(sValue))
                Case "Bis"
                    SSAbestnrVor(SSAz.iBestVor).iBis = CShort(Val(sValue))
                Case "Hintergrundtext"
                    SSAbestnrVor(SSAz.iBestVor).sHintergrundText = sValue
                Case "/Vorschrift"
                    Exit Do
                Case Else

            End Select

        Loop

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    '--------
    '- NEU -
    '--------
    Public Sub STDK_F1RollProfil(ByRef piAnzS As Short _
                                , ByRef ptDaten() As F1KunstDaten)

        ' Both parameters are ByRef, so the caller's count and array grow in place. piAnzS must
        ' hold the current last index of ptDaten on entry (0 when empty), because each new record
        ' is stored at piAnzS + 1.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023410

        Dim iRC As Short

        Dim iBDFret As Short

        Dim sCall As String = String.Empty

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim sBDF() As String = New String(1) {}

        Call Initialize(sBDF, String.Empty)

        'keine Fehlerbuchung bei STDK_Service_Open ...
        Call STDK_Service_Open(46 _
                               , 2 _
                               , String.Empty _
                               , iBDFret _
                               , sBDF _
                               , sCall _
                               , iRC _
                               , 0 _
                               , "" _
                               , "")

        'hat ja nicht funktioniert, also Fehlerbehandlung hier
        If iRC Then
            ' Error 7001 is recorded once with first argument 2 and, when xiProgramm is 1 and
            ' xbLesenPos is set, a second time with 4.
            Call ALLG_FEHL_aufnehmen(2, 7001, 12, String.Empty, iRC, False)
            If (xiProgramm = 1 And xbLesenPos = True) Then
                Call ALLG_FEHL_aufnehmen(4, 7001, 12, String.Empty, iRC, False)
            End If
            ' Jumping past the read loop also skips STDK_Service_Close, because no service was
            ' opened.
            GoTo Exit_Error
        End If

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "F1zeile"
                    ' The nested reader consumes lines through "/F1zeile", so this loop resumes
                    ' after that block.
                    Call STDK_F1RollProfil_F1zeile(piAnzS, ptDaten)
                Case Else

            End Select

        Loop

        ' Reached only after all service output has been read.
        Call STDK_Service_Close(sCall)

Exit_Error:
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    '--------
    '- NEU -
    '--------
    Public Sub STDK_F1RollProfil_F1zeile(ByRef piAnzS As Short _
                                       , ByRef ptDaten() As F1KunstDaten)

        ' Each "Kbez" starts a new record, and the following "Bez" or "Drucktext" lines fill that
        ' latest record.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023412

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "Kbez"
                    piAnzS = piAnzS + 1
                    ' Example: with piAnzS = 3 the array is resized to 0..4 with old elements
                    ' kept, and the new element 4 receives the key.
                    ReDim Preserve ptDaten(piAnzS)
                    Call Initialize(ptDaten)
                    ptDaten(piAnzS).sKbez = sValue
                Case "Bez"
                    ' "Bez" and "Drucktext" write the same field sBez; gtBenutzer.bDrucktexteF1
                    ' decides which one is kept, and the other is ignored.
                    If (Not gtBenutzer.bDrucktexteF1) Then
                        ptDaten(piAnzS).sBez = sValue
                    End If
                Case "Drucktext"
                    If (gtBenutzer.bDrucktexteF1) Then
                        ptDaten(piAnzS).sBez = sValue
                    End If
                Case "/F1zeile"
                    Exit Do
                Case Else

            End Select

        Loop

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Appends value pairs to SSKhpvix for the variant SSKhpv(SSKz.iHpVar), which the caller must
    ''' select before calling. The entries of one variant are contiguous: iIxptr points to the first
    ''' one and iIxanz counts them.
    ''' </summary>
    Public Sub STDK_Hauptprofil_IxZeile()

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023414

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "Mass"
                    ' Example: with SSKz.iHpIx = 5 and iIxptr = 0, the first "Mass" creates entry
                    ' 6 and sets iIxptr to 6; a second "Mass" creates entry 7. Each "Mass" raises
                    ' iIxanz by one.
                    SSKz.iHpIx = SSKz.iHpIx + 1
                    ReDim Preserve SSKhpvix(SSKz.iHpIx)
                    Call Initialize(SSKhpvix)
                    SSKhpvix(SSKz.iHpIx).eLg = CSng(Val(sValue))
                    'IxPtr in Hpv wird gesetzt, wenn es mehr als einen Wert gibt,
                    'iAnz enthält bereits die Anzahl der Ix
                    'hier die Sicherheitsmassnahme, dass auch nach der Zahl der Ix zugewiesen wird
                    'wenn es mal Pfosten ohne Ix gibt
                    If SSKhpv(SSKz.iHpVar).iIxptr = 0 Then SSKhpv(SSKz.iHpVar).iIxptr = SSKz.iHpIx
                    SSKhpv(SSKz.iHpVar).iIxanz = SSKhpv(SSKz.iHpVar).iIxanz + 1
                Case "IxWert"
                    ' Fills the entry created by the most recent "Mass".
                    SSKhpvix(SSKz.iHpIx).eIx = CSng(Val(sValue))
                Case "/IxWertZeile"
                    Exit Do
                Case Else

            End Select

        Loop

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the SSAdaemmzone index whose sKbez equals the "Profildaemmzone" value, appending a
    ''' new entry when no match exists. The result is 0 if the block closes before that label
    ''' appears.
    ''' </summary>
    Public Function STDK_Hauptprofil_Allg_Daemmzone() As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023416

        Dim iI As Short
        Dim iAktD As Short

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim bFound As Boolean

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            ' After a match with an existing entry, the remaining lines are only scanned for the
            ' closing tag, so that entry's sBez is not overwritten.
            If (Not bFound) Then
                Select Case sLabel
                    Case "Profildaemmzone"
                        ' Linear search over indices 1 to SSAz.iDaemmz; the first match wins.
                        For iI = 1 To SSAz.iDaemmz
                            If SSAdaemmzone(iI).sKbez = sValue Then
                                iAktD = iI
                                bFound = True
                                Exit For
                            End If
                        Next
                        If (Not bFound) Then
                            SSAz.iDaemmz = SSAz.iDaemmz + 1
                            ReDim Preserve SSAdaemmzone(SSAz.iDaemmz)
                            Call Initialize(SSAdaemmzone)
                            SSAdaemmzone(SSAz.iDaemmz).sKbez = sValue
                            iAktD = SSAz.iDaemmz
                        End If
                    Case "Bezeichnung"
                        ' Writes to the last entry, which is the one just appended when no match
                        ' was found.
                        SSAdaemmzone(SSAz.iDaemmz).sBez = sValue
                    Case "/ProfildaemmzoneDaten"
                        Exit Do
                    Case Else
                End Select
            Else
                If (sLabel = "/ProfildaemmzoneDaten") Then Exit Do
            End If

        Loop

        csFehlerzeile = iFehlerzeileAlt
        STDK_Hauptprofil_Allg_Daemmzone = iAktD
    End Function

    '------------------------------
    '- Umlenkungen für Ausführung -
    '------------------------------
    Public Sub STDK_Ausfuehrung_AusfBlock_Umlenkung(ByVal piIdxAusf As Short)

        ' Reads the redirect block of SSKausf(piIdxAusf) up to "/AusfUmlenkungsDaten", handing
        ' each "Aussen" or "Innen" sub-block to the Lage routine.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023418

        Dim iI As Short
        Dim iLage As Short

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim sH() As String

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "AusfUmlenkung"
                    ' Up to four slash-separated fields are read by position. Example: "1/205/3/7"
                    ' gives Steuerkode 1, UmAusfNr 205, BeschichtungsArt 3 and Beschichtung 7.
                    ' Missing trailing fields keep their previous values, and fields after the
                    ' fourth are ignored. A Val result outside 0 to 255 cannot convert to Byte.
                    sH = Split(sValue, "/")
                    For iI = 0 To UBound(sH)
                        Select Case iI
                            Case 0
                                SSKausf(piIdxAusf).ySteuerkode = CType(Val(sH(0)), Byte)
                            Case 1
                                SSKausf(piIdxAusf).iUmAusfNr = CShort(Val(sH(1)))
                            Case 2
                                SSKausf(piIdxAusf).yBeschichtungsArt = CType(Val(sH(2)), Byte)
                            Case 3
                                SSKausf(piIdxAusf).yBeschichtung = CType(Val(sH(3)), Byte)
                            Case Else
                        End Select
                    Next

                    ' The target number is kept only when the control code is 1. Example: "2/205"
                    ' leaves UmAusfNr at 0.
                    If (SSKausf(piIdxAusf).ySteuerkode <> 1) Then SSKausf(piIdxAusf).iUmAusfNr = 0
                Case "Trennkz"
                    SSKausf(piIdxAusf).sUmlTrennKz = sValue
                Case "Aussen"
                    ' The side index is 0 for outer and 1 for inner and becomes the first index of
                    ' the per-side arrays.
                    iLage = 0
                    Call STDK_Ausfuehrung_AusfBlock__Umlenkung_Lage(piIdxAusf, iLage)
                Case "Innen"
                    iLage = 1
                    Call STDK_Ausfuehrung_AusfBlock__Umlenkung_Lage(piIdxAusf, iLage)
                Case "/AusfUmlenkungsDaten"
                    Exit Do
                Case Else
            End Select

        Loop

        csFehlerzeile = iFehlerzeileAlt
    End Sub
    ''' <summary>
    ''' Stores one side's data in slot piLage of SSKausf(piIdxAusf). Either "/Aussen" or "/Innen"
    ''' ends the block, whichever side opened it.
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock__Umlenkung_Lage(ByVal piIdxAusf As Short _
                                                          , ByVal piLage As Short)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023420

        Dim iI As Short

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim sH() As String

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "AusfAttribut"
                    SSKausf(piIdxAusf).sUmlAusfPal(piLage) = sValue
                Case "Ausftext"
                    SSKausf(piIdxAusf).sUmlAusfText(piLage) = sValue
                Case "Farbcode"
                    SSKausf(piIdxAusf).sUmlRalTon(piLage) = sValue
                Case "RGB"
                    'RGB-Wert als "-" getrennte Zahlen '-' ist Trennzeichen "255-122-12"
                    If (InStr(sValue, "-") > 0) Then
                        sH = Split(sValue, "-")
                        For iI = 0 To 2
                            SSKausf(piIdxAusf).iRGB(piLage, iI) = CShort(Val(sH(iI)))
                        Next
                        SSKausf(piIdxAusf).bRGBda(piLage) = True
                    End If
                Case "/Aussen", "/Innen"
                    Exit Do
                Case Else
            End Select

        Loop

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    '----------------------------
    '- Dichtungsvarianten-Satz -
    '----------------------------
    Public Function STDK_DichtungsVarianteZusatz(ByVal piStdPtr As Short _
                                                 , ByVal piAusfNr As Short _
                                                 , ByVal piAusfNrDichtung As Short _
                                                 , ByRef pbNichtLieferbar As Boolean) As Short

        ' Returns the SSKdivarzus index for the key (profile pointer, piAusfNr, piAusfNrDichtung),
        ' or 0 when the variant does not exist or cannot be delivered. pbNichtLieferbar becomes
        ' true when the control code is 1. Cached keys are answered without a service call;
        ' otherwise service 47 is queried and its reply is appended to the cache.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023422

        Dim iRC As Short
        Dim iI As Short

        Dim iCallRet As Short

        Dim bBereitsGelesen As Boolean

        Dim sCall As String = String.Empty

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim sBDF(1) As String

        Dim sPtr As String = String.Empty
        Dim sFarbKz As String = String.Empty

        STDK_DichtungsVarianteZusatz = 0

        pbNichtLieferbar = False

        ' On a cache hit the stored entry decides the result: control code 1 gives 0 and not
        ' deliverable, bExist gives the index, and anything else gives 0. Each fetched key is
        ' cached, including ones that do not exist, so repeated queries avoid the service.
        For iI = 1 To SSKz.iDiVarZus
            If SSKdivarzus(iI).iPtrProf = piStdPtr Then
                If SSKdivarzus(iI).iAusfNr = piAusfNr Then
                    If SSKdivarzus(iI).iAusfNrDichtung = piAusfNrDichtung Then
                        If SSKdivarzus(iI).ySteuerkode = 1 Then
                            pbNichtLieferbar = True
                        ElseIf SSKdivarzus(iI).bExist Then
                            STDK_DichtungsVarianteZusatz = iI
                        End If
                        GoTo Exit_Function
                    End If
                End If
            End If
        Next

        Call Initialize(sBDF, String.Empty)

        sPtr = SSKzp(piStdPtr).sKbez
        sFarbKz = CStr(SSKzp(piStdPtr).yFarbKz)

        ' The four values are appended to sBDF in this order: the profile's sKbez, the execution
        ' number, the colour code and the seal's execution number. iCallRet from these calls is
        ' then passed to STDK_Service_Open.
        Call STDK_ParameterHinzu(sPtr, iCallRet, sBDF)
        Call STDK_ParameterHinzu(CStr(piAusfNr), iCallRet, sBDF)
        Call STDK_ParameterHinzu(sFarbKz, iCallRet, sBDF)
        Call STDK_ParameterHinzu(CStr(piAusfNrDichtung), iCallRet, sBDF)

        Call STDK_Service_Open(47 _
                               , 0 _
                               , String.Empty _
                               , iCallRet _
                               , sBDF _
                               , sCall _
                               , iRC _
                               , 0 _
                               , "" _
                               , "")
        If (iRC) Then
            ' The error is recorded with first argument 4 when xiProgramm is 1 and with 2
            ' otherwise.
            If (xiProgramm = 1) Then
                Call ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, iRC, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 7007, 12, String.Empty, iRC, False)
            End If
            GoTo Exit_Error
        End If

        Do Until EOF_C()

            sLine = Input_C()

            ' Once "Exist" is "0", the remaining lines are still read to the end, draining the
            ' service output before it is closed, but they are no longer parsed.
            If (Not bBereitsGelesen) Then
                Call STDK_HoleDaten(sLine, sLabel, sValue)

                Select Case sLabel
                    Case "Exist"
                        SSKz.iDiVarZus = SSKz.iDiVarZus + 1
                        ReDim Preserve SSKdivarzus(SSKz.iDiVarZus)
                        Call Initialize(SSKdivarzus)
                        SSKdivarzus(SSKz.iDiVarZus).iPtrProf = piStdPtr
                        SSKdivarzus(SSKz.iDiVarZus).iAusfNr = piAusfNr
                        SSKdivarzus(SSKz.iDiVarZus).iAusfNrDichtung = piAusfNrDichtung
                        ' bExist is true only for the exact value "1".
                        SSKdivarzus(SSKz.iDiVarZus).bExist = sValue = "1"
                        If (sValue = "0") Then
                            bBereitsGelesen = True
                            Exit Select
                        End If
                        ' A later "Steuerkode" of 1 resets this result to 0.
                        STDK_DichtungsVarianteZusatz = SSKz.iDiVarZus
                    Case "Nr"
                        SSKdivarzus(SSKz.iDiVarZus).iVarNr = CShort(Val(sValue))
                    Case "Bestellkode"
                        SSKdivarzus(SSKz.iDiVarZus).sBestellkode = sValue
                    Case "Bestellnummer"
                        SSKdivarzus(SSKz.iDiVarZus).sBestellNr = sValue
                    Case "Steuerkode"
                        SSKdivarzus(SSKz.iDiVarZus).ySteuerkode = CType(Val(sValue), Byte)
                        ' Example: "Exist" 1 followed by "Steuerkode" 1 stores the entry and
                        ' returns 0 with pbNichtLieferbar set; a later cache hit for the same key
                        ' gives the same outcome.
                        If (SSKdivarzus(SSKz.iDiVarZus).ySteuerkode = 1) Then
                            STDK_DichtungsVarianteZusatz = 0
                            pbNichtLieferbar = True
                        End If
                    Case "DTN"
                        SSKdivarzus(SSKz.iDiVarZus).iDoppelteilNr = CShort(Val(sValue))
                    Case "Preisberechnung"
                        SSKdivarzus(SSKz.iDiVarZus).iPreisberechnung = CShort(Val(sValue))
                    Case "PreisGrp"
                        SSKdivarzus(SSKz.iDiVarZus).sPrGrp = sValue
                    Case "Preis"
                        SSKdivarzus(SSKz.iDiVarZus).ePreis = CSng(Val(sValue))
                    Case "Rabattgruppe"
                        SSKdivarzus(SSKz.iDiVarZus).sRabattGrp = sValue
                    Case "Rabatt"
                        SSKdivarzus(SSKz.iDiVarZus).eRabatt = CSng(Val(sValue))
                    Case Else

                End Select
            End If

        Loop

        ' Cache hits and failed opens skip this call. Both labels below lead to restoring
        ' csFehlerzeile.
        Call STDK_Service_Close(sCall)

Exit_Function:

Exit_Error:
        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Opens service 49 with an empty parameter list and calls STDK_VerbinderSets_Set for each
    ''' "VerbinderSet" label until end of input. A failed open is recorded as error 7009 regardless
    ''' of xiProgramm.
    ''' </summary>
    Public Sub STDK_VerbinderSets()

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023424

        Dim iRC As Short
        Dim iBDFret As Short

        Dim sCall As String = String.Empty

        Dim sLabel As String = String.Empty
        Dim sLine As String = String.Empty

        Dim sValue As String = String.Empty

        Dim sBDF() As String = New String(1) {}

        Call Initialize(sBDF, String.Empty)
        Call STDK_Service_Open(49 _
                               , 0 _
                               , String.Empty _
                               , iBDFret _
                               , sBDF _
                               , sCall _
                               , iRC _
                               , 0 _
                               , "" _
                               , "")
        If (iRC) Then
            Call ALLG_FEHL_aufnehmen(2, 7009, 12, String.Empty, iRC, False)
            GoTo Exit_Error
        End If

        Do Until EOF_C()

            sLine = Input_C()

            Call STDK_HoleDaten(sLine, sLabel, sValue)

            Select Case sLabel
                Case "VerbinderSet"
                    Call STDK_VerbinderSets_Set()
                Case Else

            End Select

        Loop

        Call STDK_Service_Close(sCall)

Exit_Error:
        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
