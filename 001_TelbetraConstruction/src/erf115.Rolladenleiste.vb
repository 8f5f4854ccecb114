Imports Telbetra.Construction.Gateways.StdRollladen.[Global]
Imports Telbetra.Construction.Types

Partial Module erf115

    ''' <summary>
    ''' Rollladenprofil (Kunststoff, SRSleisteK) zur Profilnummer: aus dem Cache, sonst bei neuen
    ''' Rollladenstammdaten aus dem Dienst (pbAusDienst; dann meldet pbFehler, dass der Aufrufer
    ''' das Profil mit STDRW_Rolladenprofil übernehmen muss), sonst aus der Standarddatei
    ''' (STDR_Rolladenleiste). pbVorhanden: der Dienst kennt das Profil.
    ''' </summary>
    Function STDRV_Rolladenprofil(ByVal psKz As String, ByVal psProfNr As String, ByVal pbAusDienst As Boolean, ByVal pbVorhanden As Boolean, Optional ByRef pbFehler As Boolean = False) As Short
        Return STDRV_Leiste(False, psKz, psProfNr, pbAusDienst, pbFehler)
    End Function

    ''' <summary>
    ''' Übernimmt ein Rollladenprofil des Dienstes in SRSleisteK (STDRW_Leiste).
    ''' </summary>
    Function STDRW_Rolladenprofil(ByVal psKz As String, ByVal ptProfil As StammdatenOut) As Short
        Return STDRW_Leiste(False, psKz, ptProfil)
    End Function

    ''' <summary>
    ''' Zusatzprofil eines Kasten- oder Panzerprofils aus dem Dienst: Index in SRSleisteK
    ''' (Kennung "Z").
    ''' </summary>
    Function STDRW_Zusatzprofil(ByVal ptProfil As ZusatzprofilOut) As Short
        Return STDRW_Rolladenprofil("Z", ptProfil)
    End Function

    ''' <summary>
    ''' Leisten einer Seite (piSeite 1 links, 2 rechts) am Pfosten (pbPfosten) oder an der
    ''' Kopplung: Führungs-, Zusatz- und Aufsatzleiste und Zubehör wie bei den Außenleisten in
    ''' STDRS_Rolladensystem_Leisten.
    ''' </summary>
    Sub STDRS_Rolladensystem_Leisten_Bereich(ByVal piSeite As Short, ByVal pbPfosten As Boolean, ByRef ptLeisten As FuehrungsleistenOut)
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259124

        Dim abLeiste(2) As Boolean
        Dim aiPtr(2) As Short
        Dim atLeiste() As LeisteOut = {ptLeisten.Fuehrungsleiste, ptLeisten.Zusatzleiste, ptLeisten.Aufsatzleiste}
        Dim bFehler As Boolean
        Dim i As Short

        For i = 0 To 2
            If atLeiste(i) Is Nothing Then Continue For
            Dim sNr As String = atLeiste(i).Kbez
            abLeiste(i) = (atLeiste(i).Exist.GetValueOrDefault() = 1)
            Dim sKz As String = CStr(i + 1)
            If (Asc_C(SRSsys(SRSz.iSys).sInfo) And 8) > 0 Then
                aiPtr(i) = STDHV_Rolladenleiste(sKz, sNr, True, abLeiste(i), bFehler)
                If bFehler Then aiPtr(i) = STDHW_Rolladenleiste(sKz, atLeiste(i))
            ElseIf (Asc_C(SRSsys(SRSz.iSys).sInfo) And &H40S) > 0 Then
                aiPtr(i) = erf110n.STDK_RollProfil(sNr, True)
            Else
                aiPtr(i) = STDRV_Rolladenprofil(sKz, sNr, True, abLeiste(i), bFehler)
                If bFehler Then aiPtr(i) = STDRW_Rolladenprofil(sKz, atLeiste(i))
            End If
        Next i

        Dim sZubehoerNr As String = String.Empty
        If ptLeisten.Zubehoer IsNot Nothing Then sZubehoerNr = ptLeisten.Zubehoer.ArtNr

        If pbPfosten Then
            SRSsys(SRSz.iSys).iPtrFuehrPf(piSeite) = aiPtr(0)
            SRSsys(SRSz.iSys).iPtrZusatzPf(piSeite) = aiPtr(1)
            SRSsys(SRSz.iSys).iPtrAufsatzPf(piSeite) = aiPtr(2)
            SRSsys(SRSz.iSys).iPtrZubPf(piSeite) = STDR_Rolladenzubehoer(sZubehoerNr)
        Else
            SRSsys(SRSz.iSys).iPtrFuehrKp(piSeite) = aiPtr(0)
            SRSsys(SRSz.iSys).iPtrZusatzKp(piSeite) = aiPtr(1)
            SRSsys(SRSz.iSys).iPtrAufsatzKp(piSeite) = aiPtr(2)
            SRSsys(SRSz.iSys).iPtrZubKp(piSeite) = STDR_Rolladenzubehoer(sZubehoerNr)
        End If

        csFehlerzeile = ProcErr
    End Sub

    ''' <summary>
    ''' Höhenrollladenleiste (Holz, SRSleisteH) zur Profilnummer: aus dem Cache, sonst bei neuen
    ''' Rollladenstammdaten aus dem Dienst (pbAusDienst; pbFehler: der Aufrufer übernimmt sie mit
    ''' STDHW_Rolladenleiste), sonst aus der Holzstandarddatei (STDH_Rolladenleiste).
    ''' </summary>
    Function STDHV_Rolladenleiste(ByVal psKz As String, ByVal psProfNr As String, ByVal pbAusDienst As Boolean, ByVal pbVorhanden As Boolean, Optional ByRef pbFehler As Boolean = False) As Short
        Return STDRV_Leiste(True, psKz, psProfNr, pbAusDienst, pbFehler)
    End Function

    ''' <summary>
    ''' Übernimmt eine Höhenrollladenleiste des Dienstes in SRSleisteH (STDRW_Leiste).
    ''' </summary>
    Function STDHW_Rolladenleiste(ByVal psKz As String, ByVal ptProfil As StammdatenOut) As Short
        Return STDRW_Leiste(True, psKz, ptProfil)
    End Function

    ''' <summary>
    ''' STDRV_Rolladenprofil (SRSleisteK) und STDHV_Rolladenleiste (pbHolz: SRSleisteH): ohne
    ''' Dienst liest die Standarddatei (STDR_/STDH_Rolladenleiste, die zuerst im Cache suchen),
    ''' mit dem Dienst nur der Cache; pbFehler: dort nicht gefunden.
    ''' </summary>
    Private Function STDRV_Leiste(ByVal pbHolz As Boolean, ByVal psKz As String, ByVal psProfNr As String, ByVal pbAusDienst As Boolean, ByRef pbFehler As Boolean) As Short
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259120

        pbFehler = False
        If Not (pbAusDienst AndAlso gbNeueRollladenStammdaten) Then
            STDRV_Leiste = If(pbHolz, STDH_Rolladenleiste(psKz, psProfNr), STDR_Rolladenleiste(psKz, psProfNr))
        ElseIf psProfNr <= Space(Len(psProfNr)) Then
            STDRV_Leiste = 0
        Else
            STDRV_Leiste = STDRV_LeisteImCache(pbHolz, Trim(psProfNr))
            pbFehler = (STDRV_Leiste = 0)
        End If
        csFehlerzeile = ProcErr
    End Function

    ''' <summary>Index der Leiste psKbez in SRSleisteK (pbHolz: SRSleisteH), sonst 0.</summary>
    Private Function STDRV_LeisteImCache(ByVal pbHolz As Boolean, ByVal psKbez As String) As Short
        Dim i As Short
        For i = 1 To If(pbHolz, SRSz.iLeisteH, SRSz.iLeisteK)
            If psKbez = Trim(If(pbHolz, SRSleisteH(i).sKbez, SRSleisteK(i).sKbez)) Then Return i
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Übernimmt eine Leiste des Dienstes in SRSleisteK (mit Drucktexten, Fehlerbereich 18) bzw.
    ''' bei pbHolz in SRSleisteH (Fehlerbereich 11), nach den Regeln von STDRW_Verstaerkung: leere
    ''' Kurzbezeichnung 0, bekannte ihr Index, unbekannte nur mit Exist = 1, sonst Fehler 104.
    ''' </summary>
    Private Function STDRW_Leiste(ByVal pbHolz As Boolean, ByVal psKz As String, ByVal ptProfil As StammdatenOut) As Short
        Dim csFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259122

        STDRW_Leiste = 0
        Dim sKbez As String = String.Empty
        If ptProfil IsNot Nothing Then sKbez = Trim(ptProfil.Kbez)
        If sKbez <> String.Empty Then STDRW_Leiste = STDRV_LeisteImCache(pbHolz, sKbez)
        If sKbez = String.Empty OrElse STDRW_Leiste > 0 Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        If ptProfil.Exist.GetValueOrDefault() = 1 Then
            If pbHolz Then
                SRSz.iLeisteH += 1S
                ReDim Preserve SRSleisteH(SRSz.iLeisteH)
                Utility.Initialize(SRSleisteH)
                SRSleisteH(SRSz.iLeisteH).sKz = Text.StringTools.GetChar(psKz)
                SRSleisteH(SRSz.iLeisteH).sKbez = sKbez
                SRSleisteH(SRSz.iLeisteH).sBez = ptProfil.Bez
                STDRW_Leiste = SRSz.iLeisteH
            Else
                SRSz.iLeisteK += 1S
                ReDim Preserve SRSleisteK(SRSz.iLeisteK)
                Utility.Initialize(SRSleisteK)
                SRSleisteK(SRSz.iLeisteK).sKz = Text.StringTools.GetChar(psKz)
                SRSleisteK(SRSz.iLeisteK).sKbez = sKbez
                SRSleisteK(SRSz.iLeisteK).sBez = ptProfil.Bez
                SRSleisteK(SRSz.iLeisteK).sDruckText(0) = ptProfil.Drucktext
                SRSleisteK(SRSz.iLeisteK).sDruckText(1) = ptProfil.Drucktext2
                STDRW_Leiste = SRSz.iLeisteK
            End If
        ElseIf (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
            Dim iBereich As Short = If(pbHolz, 11S, 18S)
            ALLG_FEHL_aufnehmen(2, CInt(5000 + Text.StringTools.Val(psKz)), iBereich, sKbez, 104, False)
            If xiProgramm = 1 AndAlso xbLesenPos = True Then
                ALLG_FEHL_aufnehmen(4, CInt(5000 + Text.StringTools.Val(psKz)), iBereich, sKbez, 104, False)
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Function

End Module
