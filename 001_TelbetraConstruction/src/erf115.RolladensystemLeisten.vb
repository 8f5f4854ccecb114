' Reads roller-shutter setup data from a buffer record into the shared tables SRSsys, SRSzub,
' BSrollallg and SSFsys, turning text codes into table indices. The two reader procedures take
' each raw field through ALLG_ByteInString into a string and pass it to a lookup routine. Each
' lookup returns the matching table index or appends a new entry. STDR_Rolladenzubehoer and
' STDF_System follow the same pattern: search the cached table first, and only append when the key
' is not found, so repeated calls with the same key reuse one entry. Each routine saves
' csFehlerzeile on entry and puts the saved value back on its normal exit paths.
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Partial Public Module erf115

    ''' <summary>
    ''' Fills the strip and accessory indices of the current system SRSsys(SRSz.iSys), so SRSz.iSys
    ''' must already point at a valid entry. The two outer branches differ only in the resolver used
    ''' for strips: STDH_Rolladenleiste when bit 8 of the first character of sInfo is set, otherwise
    ''' STDR_Rolladenleiste. Accessories use STDR_Rolladenzubehoer in both branches.
    ''' </summary>
    Public Sub STDR_Rolladensystem_Leisten(ByRef ptPufferLei As UmLesenRolladenSystem)

        Const csMODUL = "erf115."
        Const csPROC = "STDR_Rolladensystem_Leisten"
        Const csMODPROC = csMODUL & csPROC

        ' The caller's value is kept here and written back at the end, so nested calls each leave
        ' csFehlerzeile as they found it.
        Dim lErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6259034

        Dim i As Short
        ' One scratch string is reused for every field; each ALLG_ByteInString call rewrites it
        ' before the value is resolved.
        Dim x As String = String.Empty

        ' Example: if the first character of sInfo has code 9, then 9 And 8 = 8, which is greater
        ' than 0, so this branch is taken.
        If (Asc_C(SRSsys(SRSz.iSys).sInfo) And 8) > 0 Then
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleiste.y)
            SRSsys(SRSz.iSys).iPtrFuehr = STDH_Rolladenleiste("1", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleiste.y)
            SRSsys(SRSz.iSys).iPtrZusatz = STDH_Rolladenleiste("2", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleiste.y)
            SRSsys(SRSz.iSys).iPtrAufsatz = STDH_Rolladenleiste("3", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoer.y)
            SRSsys(SRSz.iSys).iPtrZub = STDR_Rolladenzubehoer(x)

            ' When neither licence flag is set, the buffer's per-index fields are ignored. Indices
            ' 1 and 2 of both the Pf and Kp arrays get copies of the single strip and accessory
            ' indices, and the seat codes are fixed to "1" and "3".
            If Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile And Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Then

                For i = 1 To 2
                    SRSsys(SRSz.iSys).iPtrFuehrPf(i) = SRSsys(SRSz.iSys).iPtrFuehr
                    SRSsys(SRSz.iSys).iPtrZusatzPf(i) = SRSsys(SRSz.iSys).iPtrZusatz
                    SRSsys(SRSz.iSys).iPtrAufsatzPf(i) = SRSsys(SRSz.iSys).iPtrAufsatz
                    SRSsys(SRSz.iSys).iPtrZubPf(i) = SRSsys(SRSz.iSys).iPtrZub
                Next i
                SRSsys(SRSz.iSys).sSitzFuehrPf = "1"c

                For i = 1 To 2
                    SRSsys(SRSz.iSys).iPtrFuehrKp(i) = SRSsys(SRSz.iSys).iPtrFuehr
                    SRSsys(SRSz.iSys).iPtrZusatzKp(i) = SRSsys(SRSz.iSys).iPtrZusatz
                    SRSsys(SRSz.iSys).iPtrAufsatzKp(i) = SRSsys(SRSz.iSys).iPtrAufsatz
                    SRSsys(SRSz.iSys).iPtrZubKp(i) = SRSsys(SRSz.iSys).iPtrZub
                Next i
                SRSsys(SRSz.iSys).sSitzFuehrKp = "3"c
            Else
                ' Buffer arrays are zero-based while the SRSsys arrays are used at 1 and 2, hence
                ' i - 1 on the read side.
                For i = 1 To 2
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrFuehrPf(i) = STDH_Rolladenleiste("1", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZusatzPf(i) = STDH_Rolladenleiste("2", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrAufsatzPf(i) = STDH_Rolladenleiste("3", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoerPf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZubPf(i) = STDR_Rolladenzubehoer(x)
                Next i
                ' The seat code is written straight into the SRSsys field instead of going through
                ' x.
                ALLG_ByteInString(SRSsys(SRSz.iSys).sSitzFuehrPf, 0, 0, ptPufferLei.sSitzEinzelleistePf.y, 0, False)
                For i = 1 To 2
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrFuehrKp(i) = STDH_Rolladenleiste("1", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZusatzKp(i) = STDH_Rolladenleiste("2", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrAufsatzKp(i) = STDH_Rolladenleiste("3", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoerKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZubKp(i) = STDR_Rolladenzubehoer(x)
                Next i
                ALLG_ByteInString(SRSsys(SRSz.iSys).sSitzFuehrKp, 0, 0, ptPufferLei.sSitzEinzelleisteKp.y, 0, False)
            End If
        Else
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleiste.y)
            SRSsys(SRSz.iSys).iPtrFuehr = STDR_Rolladenleiste("1", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleiste.y)
            SRSsys(SRSz.iSys).iPtrZusatz = STDR_Rolladenleiste("2", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleiste.y)
            SRSsys(SRSz.iSys).iPtrAufsatz = STDR_Rolladenleiste("3", x)
            ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoer.y)
            SRSsys(SRSz.iSys).iPtrZub = STDR_Rolladenzubehoer(x)

            ' This mirrors the licence handling above; only the strip resolver differs.
            If Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile And Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Then

                For i = 1 To 2
                    SRSsys(SRSz.iSys).iPtrFuehrPf(i) = SRSsys(SRSz.iSys).iPtrFuehr
                    SRSsys(SRSz.iSys).iPtrZusatzPf(i) = SRSsys(SRSz.iSys).iPtrZusatz
                    SRSsys(SRSz.iSys).iPtrAufsatzPf(i) = SRSsys(SRSz.iSys).iPtrAufsatz
                    SRSsys(SRSz.iSys).iPtrZubPf(i) = SRSsys(SRSz.iSys).iPtrZub
                Next i
                SRSsys(SRSz.iSys).sSitzFuehrPf = "1"c

                For i = 1 To 2
                    SRSsys(SRSz.iSys).iPtrFuehrKp(i) = SRSsys(SRSz.iSys).iPtrFuehr
                    SRSsys(SRSz.iSys).iPtrZusatzKp(i) = SRSsys(SRSz.iSys).iPtrZusatz
                    SRSsys(SRSz.iSys).iPtrAufsatzKp(i) = SRSsys(SRSz.iSys).iPtrAufsatz
                    SRSsys(SRSz.iSys).iPtrZubKp(i) = SRSsys(SRSz.iSys).iPtrZub
                Next i
                SRSsys(SRSz.iSys).sSitzFuehrKp = "3"c
            Else
                For i = 1 To 2
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrFuehrPf(i) = STDR_Rolladenleiste("1", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZusatzPf(i) = STDR_Rolladenleiste("2", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleistePf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrAufsatzPf(i) = STDR_Rolladenleiste("3", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoerPf(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZubPf(i) = STDR_Rolladenzubehoer(x)
                Next i
                ALLG_ByteInString(SRSsys(SRSz.iSys).sSitzFuehrPf, 0, 0, ptPufferLei.sSitzEinzelleistePf.y, 0, False)
                For i = 1 To 2
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sFuehrleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrFuehrKp(i) = STDR_Rolladenleiste("1", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZusatzleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZusatzKp(i) = STDR_Rolladenleiste("2", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sAufsatzleisteKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrAufsatzKp(i) = STDR_Rolladenleiste("3", x)
                    ALLG_ByteInString(x, 0, 0, ptPufferLei.sZubehoerKp(i - 1).y)
                    SRSsys(SRSz.iSys).iPtrZubKp(i) = STDR_Rolladenzubehoer(x)
                Next i
                ALLG_ByteInString(SRSsys(SRSz.iSys).sSitzFuehrKp, 0, 0, ptPufferLei.sSitzEinzelleisteKp.y, 0, False)
            End If
        End If

        csFehlerzeile = lErrLine
    End Sub

    ''' <summary>
    ''' Rebuilds the default box, armour and operating-system selections in BSrollallg(1) from the
    ''' buffer. The pointer fields are zeroed before each loop so that leftovers from an earlier
    ''' call do not survive when no entry qualifies.
    ''' </summary>
    Public Sub STDR_Rolladensystem_Systeme(ByRef ptPufferSys As UmLesenRolladenSystem)

        Const csMODUL = "erf115."
        Const csPROC = "STDR_Rolladensystem_Systeme"
        Const csMODPROC = csMODUL & csPROC

        Dim lErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6259036

        Dim i As Short
        Dim iPtr As Short
        Dim x As String = String.Empty
        Dim sY As String = String.Empty

        BSrollallg(1).iPtrKastenSystem = 0
        BSrollallg(1).iPtrKasten = 0
        For i = 1 To 5
            ALLG_ByteInString(x, 0, 0, ptPufferSys.sKastenSystem(i - 1).y)
            ' Only entries that compare greater than eleven spaces are processed. A blank or empty
            ' field compares lower and is skipped, so gaps in the five slots are allowed.
            If x > Space(11) Then
                ALLG_ByteInString(sY, 0, 0, ptPufferSys.sKastensystemKz(i - 1).y)
                STDR_Kastensystem(True, x, sY, True)
            End If
        Next i

        BSrollallg(1).iPtrPanzerSystem = 0
        For i = 1 To 5
            ALLG_ByteInString(x, 0, 0, ptPufferSys.sPanzerSystem(i - 1).y)
            If x > Space(11) Then
                ALLG_ByteInString(sY, 0, 0, ptPufferSys.sPanzersystemKz(i - 1).y)
                STDR_Panzersystem(True, x, sY)
            End If
        Next i

        BSrollallg(1).iPtrBedienSystem = 0
        ' There are fifteen operating-system slots. Each non-blank one is resolved, but only an
        ' entry whose flag field is exactly "X" becomes the default. If several entries are
        ' flagged, the last one wins; if none is flagged, the pointer stays 0.
        For i = 1 To 15
            ALLG_ByteInString(x, 0, 0, ptPufferSys.sBediensystem(i - 1).y)
            If x > Space(11) Then
                iPtr = STDR_Bediensystem(True, x)
                ALLG_ByteInString(x, 0, 0, ptPufferSys.sBediensystemKz(i - 1).y)
                If x = "X" Then BSrollallg(1).iPtrBedienSystem = iPtr
            End If
        Next i

        csFehlerzeile = lErrLine
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of an accessory by article number, adding it to SRSzub if it is
    ''' new, or 0 for a blank number. The argument is passed ByRef but is not changed here.
    ''' </summary>
    Public Function STDR_Rolladenzubehoer(ByRef psArtNr As String) As Short

        Const csMODUL = "erf115."
        Const csPROC = "STDR_Rolladenzubehoer"
        Const csMODPROC = csMODUL & csPROC

        Dim lErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6259038

        Dim i As Short
        Dim sSuch As String = String.Empty

        STDR_Rolladenzubehoer = 0
        ' A string of only spaces, or an empty one (Space(0) is also empty), is not above its own
        ' length of spaces, so it yields 0 with no table entry.
        If psArtNr <= Space(Len(psArtNr)) Then
            csFehlerzeile = lErrLine
            Exit Function
        End If

        ' Matching is done on trimmed values on both sides, so "AB12 " and " AB12" resolve to the
        ' same entry.
        sSuch = Trim(psArtNr)
        For i = 1 To SRSz.iZub
            If sSuch = Trim(SRSzub(i).sArtNr.Value) Then
                STDR_Rolladenzubehoer = i
                csFehlerzeile = lErrLine
                Exit Function
            End If
        Next i

        ' Example: with SRSz.iZub = 3 and no match, the count becomes 4, the array is grown to
        ' index 4, and 4 is returned.
        SRSz.iZub = SRSz.iZub + 1
        ReDim Preserve SRSzub(SRSz.iZub)
        ' Initialize is run on the whole array after the resize, before the new entry's article
        ' number is set.
        Utility.Initialize(SRSzub)

        SRSzub(SRSz.iZub).sArtNr = sSuch

        STDR_Rolladenzubehoer = SRSz.iZub

        csFehlerzeile = lErrLine
    End Function

    ''' <summary>
    ''' Returns the 1-based index of a fly-screen system in SSFsys by short term. A new system is
    ''' fetched from the additional-unit service only on a cache miss. Returns 0 if the service
    ''' raises an ExchangeException.
    ''' </summary>
    Public Function STDF_System(ByVal psSystem As String) As Short

        Const csMODUL = "erf115."
        Const csPROC = "STDF_System"
        Const csMODPROC = csMODUL & csPROC

        Dim lErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6259040

        Dim siIndex As Integer

        For siIndex = 1 To SSFz.iSys
            ' Unlike the accessory lookup, this comparison is exact with no trimming, so keys that
            ' differ only in spaces create separate entries.
            If SSFsys(siIndex).sKbez = psSystem Then
                csFehlerzeile = lErrLine
                Return CShort(siIndex)
            End If
        Next siIndex

        STDF_System = 0

        Try

            ' Application-Service aufrufen
            With GetAdditionalUnitSystemService.Execute( _
                Services.AdditionalUnit.FlyScreen, _
                psSystem)

                ' The table grows only after Execute has returned. A service failure therefore
                ' leaves SSFz.iSys and SSFsys unchanged.
                SSFz.iSys = SSFz.iSys + 1
                ReDim Preserve SSFsys(SSFz.iSys)
                Utility.Initialize(SSFsys)

                SSFsys(SSFz.iSys).sKbez = .ShortTerm
                SSFsys(SSFz.iSys).sBez(0) = .Description1
                SSFsys(SSFz.iSys).sBez(1) = .Description2

                SSFsys(SSFz.iSys).iDefault = .Default

                ' The four display options are packed as bits 1, 2, 4 and 8 into whatever value
                ' Initialize left. Example: HatchingPositionTable plus ApplianceSketchList ORs in
                ' 1 and 8, giving 9 on a zero start.
                If .HatchingPositionTable Then SSFsys(SSFz.iSys).iDarstellung = SSFsys(SSFz.iSys).iDarstellung Or 1
                If .HatchingList Then SSFsys(SSFz.iSys).iDarstellung = SSFsys(SSFz.iSys).iDarstellung Or 2
                If .ApplianceSketchPositionTable Then SSFsys(SSFz.iSys).iDarstellung = SSFsys(SSFz.iSys).iDarstellung Or 4
                If .ApplianceSketchList Then SSFsys(SSFz.iSys).iDarstellung = SSFsys(SSFz.iSys).iDarstellung Or 8

                STDF_System = SSFz.iSys

            End With

        Catch ex As Telbetra.Framework.Exchange.ExchangeException

            ' Fehler ausgeben
            ALLG_FEHL_aufnehmen(2, 1019, 12, ex.Message, 104, False)
            ' A second error record with the same data is added only when xiProgramm is 1 and
            ' xbLesenPos is set.
            If (xiProgramm = 1) And xbLesenPos Then
                ALLG_FEHL_aufnehmen(4, 1019, 12, ex.Message, 104, False)
            End If

        End Try

        ' This is reached after both success and a caught exchange error; the earlier Return
        ' restores the value itself.
        csFehlerzeile = lErrLine

    End Function

End Module
