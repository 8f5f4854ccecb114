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
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259120

        Dim i As Short
        STDRV_Rolladenprofil = 0
        pbFehler = False

        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = ProcErr
            Exit Function
        End If

        Dim sProfNr As String = Trim(psProfNr)
        For i = 1 To SRSz.iLeisteK
            If sProfNr = Trim(SRSleisteK(i).sKbez) Then
                STDRV_Rolladenprofil = i
                csFehlerzeile = ProcErr
                Exit Function
            End If
        Next i

        If pbAusDienst AndAlso gbNeueRollladenStammdaten Then
            pbFehler = True
        Else
            STDRV_Rolladenprofil = STDR_Rolladenleiste(psKz, psProfNr)
        End If
        csFehlerzeile = ProcErr
    End Function

    ''' <summary>
    ''' Übernimmt ein Rollladenprofil des Dienstes in SRSleisteK, nach den Regeln von
    ''' STDRW_Verstaerkung: leere Kurzbezeichnung 0, bekannte ihr Index, unbekannte nur mit
    ''' Exist = 1, sonst Fehler 104.
    ''' </summary>
    Function STDRW_Rolladenprofil(ByVal psKz As String, ByVal ptProfil As StammdatenOut) As Short
        Dim csFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259122

        Dim i As Short
        STDRW_Rolladenprofil = 0
        If ptProfil Is Nothing Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        Dim sKbez As String = Trim(ptProfil.Kbez)
        If sKbez = String.Empty Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        For i = 1 To SRSz.iLeisteK
            If sKbez = Trim(SRSleisteK(i).sKbez) Then
                STDRW_Rolladenprofil = i
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next i

        If ptProfil.Exist.GetValueOrDefault() = 1 Then
            SRSz.iLeisteK += 1S
            ReDim Preserve SRSleisteK(SRSz.iLeisteK)
            Utility.Initialize(SRSleisteK)
            SRSleisteK(SRSz.iLeisteK).sKz = Text.StringTools.GetChar(psKz)
            SRSleisteK(SRSz.iLeisteK).sKbez = sKbez
            SRSleisteK(SRSz.iLeisteK).sBez = ptProfil.Bez
            SRSleisteK(SRSz.iLeisteK).sDruckText(0) = ptProfil.Drucktext
            SRSleisteK(SRSz.iLeisteK).sDruckText(1) = ptProfil.Drucktext2
            STDRW_Rolladenprofil = SRSz.iLeisteK
        ElseIf (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
            ALLG_FEHL_aufnehmen(2, CInt(5000 + Text.StringTools.Val(psKz)), 18, sKbez, 104, False)
            If xiProgramm = 1 AndAlso xbLesenPos = True Then
                ALLG_FEHL_aufnehmen(4, CInt(5000 + Text.StringTools.Val(psKz)), 18, sKbez, 104, False)
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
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
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259126

        Dim i As Short
        STDHV_Rolladenleiste = 0
        pbFehler = False

        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = ProcErr
            Exit Function
        End If

        Dim sProfNr As String = Trim(psProfNr)
        For i = 1 To SRSz.iLeisteH
            If sProfNr = Trim(SRSleisteH(i).sKbez) Then
                STDHV_Rolladenleiste = i
                csFehlerzeile = ProcErr
                Exit Function
            End If
        Next i

        If pbAusDienst AndAlso gbNeueRollladenStammdaten Then
            pbFehler = True
        Else
            STDHV_Rolladenleiste = STDH_Rolladenleiste(psKz, psProfNr)
        End If
        csFehlerzeile = ProcErr
    End Function

    ''' <summary>
    ''' Übernimmt eine Höhenrollladenleiste des Dienstes in SRSleisteH (Regeln wie
    ''' STDRW_Rolladenprofil).
    ''' </summary>
    Function STDHW_Rolladenleiste(ByVal psKz As String, ByVal ptProfil As StammdatenOut) As Short
        Dim csFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259128

        Dim i As Short
        STDHW_Rolladenleiste = 0
        If ptProfil Is Nothing Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        Dim sKbez As String = Trim(ptProfil.Kbez)
        If sKbez = String.Empty Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        For i = 1 To SRSz.iLeisteH
            If sKbez = Trim(SRSleisteH(i).sKbez) Then
                STDHW_Rolladenleiste = i
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next i

        If ptProfil.Exist.GetValueOrDefault() = 1 Then
            SRSz.iLeisteH += 1S
            ReDim Preserve SRSleisteH(SRSz.iLeisteH)
            Utility.Initialize(SRSleisteH)
            SRSleisteH(SRSz.iLeisteH).sKz = Text.StringTools.GetChar(psKz)
            SRSleisteH(SRSz.iLeisteH).sKbez = sKbez
            SRSleisteH(SRSz.iLeisteH).sBez = ptProfil.Bez
            STDHW_Rolladenleiste = SRSz.iLeisteH
        ElseIf (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
            ALLG_FEHL_aufnehmen(2, CInt(5000 + Text.StringTools.Val(psKz)), 11, sKbez, 104, False)
            If xiProgramm = 1 AndAlso xbLesenPos = True Then
                ALLG_FEHL_aufnehmen(4, CInt(5000 + Text.StringTools.Val(psKz)), 11, sKbez, 104, False)
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Function

End Module
