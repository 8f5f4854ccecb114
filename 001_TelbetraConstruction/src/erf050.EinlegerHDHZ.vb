' Checks corner connections of inserts on one field: each end marked "HD" must be paired with an
' "HZ" end of an earlier matching insert. PLSB_EINL_PruefeHDHZ first clears this field's error
' class, then collects "index/end" keys for both kinds and compares them. For each HZ end it asks
' PLSB_EINL_PruefeHDHZ_Konter for the counterpart. Both routines save csFehlerzeile, set their own
' value and restore it on every exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf050

    Public Sub PLSB_EINL_PruefeHDHZ(piKz As Short, piDurchlauf As Short, piFeldNr As Short, pbVerbund As Boolean, _
                                    ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, BS0einlf() As Short, _
                                    ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, _
                                    ByRef BS0bld() As Tblendrahmen)
        Dim SVFehlerzeile As Integer
        Dim i As Short, ip As Short
        Dim is_ As Short, jHZ As Short, ios As Short, insnr As Short
        Dim iFehlerZaehlerHD As Short
        Dim iFehlerZaehlerHZ As Short
        Dim ebengbez As String, s As String
        Dim definisth() As String
        Dim gefundenh() As String

        ' The saved value is restored before each Exit Sub and at the end, so callers see their
        ' own csFehlerzeile again.
        SVFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015154

        ReDim definisth(1)
        Initialize(definisth, "")
        ReDim gefundenh(1)
        Initialize(gefundenh, "")
        ' The pass and compound flag pick the class offset: pass 1 gives 7 with compound or 5
        ' without, and any other pass gives 6. For example, pass 1 with compound and piKz = 1
        ' gives ALLG_FEHL_KlassNr(37, 65).
        If piDurchlauf = 1 Then
            If pbVerbund Then
                ip = 7
            Else
                ip = 5
            End If
        Else
            ip = 6
        End If
        If piKz = 1 Then
            i = ALLG_FEHL_KlassNr(30 + ip, 65)
        Else
            i = ALLG_FEHL_KlassNr(30 + ip, 64)
        End If
        ' Old errors of this class and field are cleared before the early exits, so a field
        ' without inserts ends with no errors left.
        ALLG_FEHL_loeschen(3, i, i, piFeldNr, 0)
        If BS0fz.einl = 0 Then
            csFehlerzeile = SVFehlerzeile
            Exit Sub
        End If
        If BS0fz.einlf = 0 Then
            csFehlerzeile = SVFehlerzeile
            Exit Sub
        End If
        ebengbez = CStr(BSfeldueb(piFeldNr).ebene) & CStr(BSfeldueb(piFeldNr).rang)
        If pbVerbund Then
            ios = 1
        Else
            ios = 0
        End If
        ' An entry is counted only if its index is positive, kz masked with 9 equals piKz, its
        ' level and rank match the field, and bit 7 of kz matches the compound flag.
        For is_ = 1 To BS0fz.einlf
            If (BS0einlf(is_) > 0) Then
                If ((erfz25.Asc_C(BS0einl(BS0einlf(is_)).kz) And 9) = piKz) Then
                    If (ebengbez = CStr(BS0einl(BS0einlf(is_)).ebene) & CStr(BS0einl(BS0einlf(is_)).rang)) Then
                        If (((erfz25.Asc_C(BS0einl(BS0einlf(is_)).kz) And 128) >> 7) = ios) Then
                            erfz27.ALLG_FeldseiteDesEinlegers(piDurchlauf, piFeldNr, pbVerbund, _
                                                              BS0einl(BS0einlf(is_)).zwnr, CStr(BS0einl(BS0einlf(is_)).anfecke), CStr(BS0einl(BS0einlf(is_)).endecke), BS0felds)
                            ' Both connection ends of the insert are read, jHZ = 1 and jHZ = 2.
                            jHZ = 1
                            Do
                                s = erf110n.STDK_Eckverb_Get(BS0iverb(BS0einl(BS0einlf(is_)).vbptr(jHZ)).ptr, 1)
                                If s = "HD" Then
                                    iFehlerZaehlerHD = iFehlerZaehlerHD + 1
                                    ReDim Preserve definisth(iFehlerZaehlerHD)
                                    Initialize(definisth, "")
                                    definisth(iFehlerZaehlerHD) = CStr(is_) & "/" & CStr(jHZ)
                                ElseIf s = "HZ" Then
                                    ' The counterpart is searched for with the connection's second
                                    ' tnr value.
                                    insnr = PLSB_EINL_PruefeHDHZ_Konter(piFeldNr, pbVerbund, is_, BS0iverb(BS0einl(BS0einlf(is_)).vbptr(jHZ)).tnr(2), BS0einlf, BS0einl, BS0felds, BS0bld)
                                    iFehlerZaehlerHZ = iFehlerZaehlerHZ + 1
                                    ReDim Preserve gefundenh(iFehlerZaehlerHZ)
                                    Initialize(gefundenh, "")
                                    ' The key holds the counterpart's position and the opposite
                                    ' end, 3 - jHZ. An HZ on end 1 whose counterpart is at
                                    ' position 3 gives "3/2", which matches an HD recorded on
                                    ' position 3, end 2.
                                    gefundenh(iFehlerZaehlerHZ) = CStr(insnr) & "/" & CStr(3 - jHZ)
                                End If
                                jHZ = jHZ + 1
                            Loop Until jHZ > 2
                        End If
                    End If
                End If
            End If
        Next
        ' Unequal counts of HD and HZ ends give error 8112 with no pairing check.
        If iFehlerZaehlerHD <> iFehlerZaehlerHZ Then
            ALLG_FEHL_aufnehmen(1, i, piFeldNr, "", 8112, False)
        ElseIf iFehlerZaehlerHD > 0 Then
            insnr = 0
            For is_ = 1 To iFehlerZaehlerHZ
                ' A key starting with "0" means the search returned 0 and no counterpart was
                ' found. This gives error 8111 and ends the check.
                If Left(gefundenh(is_), 1) = "0" Then
                    ALLG_FEHL_aufnehmen(1, i, piFeldNr, "", 8111, False)
                    csFehlerzeile = SVFehlerzeile
                    Exit Sub
                End If
                For jHZ = 1 To iFehlerZaehlerHD
                    If definisth(jHZ) = gefundenh(is_) Then
                        insnr = insnr + 1
                        Exit For
                    End If
                Next
            Next
            ' Each HZ key counts at most one match, so fewer matches than HD ends gives error
            ' 8112.
            If insnr < iFehlerZaehlerHD Then ALLG_FEHL_aufnehmen(1, i, piFeldNr, "", 8112, False)
        End If
        csFehlerzeile = SVFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns the position in BS0einlf of the nearest earlier insert that ALLG_EINL_Aktiv accepts
    ''' for this field and piSnr, or 0 if none does.
    ''' </summary>
    Public Function PLSB_EINL_PruefeHDHZ_Konter(piFeldNr As Short, pbVerbund As Boolean, piIdxSuch As Short, piSnr As Short, _
                                                ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, _
                                                ByRef BS0felds() As Tfeldseite, ByRef BS0bld() As Tblendrahmen) As Short
        Dim SVFehlerzeile As Integer
        Dim is_ As Short, jf As Short
        Dim inr As Short
        Dim ige(1) As Short

        SVFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015156

        PLSB_EINL_PruefeHDHZ_Konter = 0
        jf = 1
        ige(1) = piFeldNr
        ' The search runs backward from just before piIdxSuch, so the closest preceding insert
        ' wins. A piIdxSuch of 1 searches nothing and returns 0.
        For is_ = piIdxSuch - 1 To 1 Step -1
            inr = BS0einlf(is_)
            If ALLG_EINL_Aktiv(7, inr, pbVerbund, jf, ige, piSnr, BS0bld, BS0felds, BS0einl, False) Then
                PLSB_EINL_PruefeHDHZ_Konter = is_
                Exit For
            End If
        Next
        csFehlerzeile = SVFehlerzeile
    End Function

End Module
