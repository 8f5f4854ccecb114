' Opens the profile-group files SH1 to SH6 and the fixed file STD.XH0_U, one routine per file,
' each binding the block gtTPblk(n).y and, on success, setting the flag TPoffen(n) for slots 1 to
' 7. Each routine saves the global csFehlerzeile and sets its own marker so that a failure can be
' located. It restores the previous value before returning, so these routines can run inside
' others that use the same scheme. On a nonzero status from BtrOpen, the error is recorded with
' ALLG_FEHL_aufnehmen and then evaluated at once with ALLG_FEHL_auswerten; the open flag is then
' left unset.
#Region "Imports"

#End Region

Public Module Erf124

#Region "Constants"

    ''' <summary>
    ''' klModulID is klModul times 1000; the csFehlerzeile markers below (6032002 to 6032014) are
    ''' that base plus an even step per routine.
    ''' </summary>
    Private Const klModul As Short = 6032               'Moduloffset für Fehlerstellen
    Private Const klModulID As Integer = 6032000        'Modulnummer * 1000

#End Region

#Region "Public methods"

    '**************************************************************************************************************************
    '**************************************************************************************************************************
    '*****                                                                                                                *****
    '*****    Programmcode                                                                                                *****
    '*****                                                                                                                *****
    '**************************************************************************************************************************
    '**************************************************************************************************************************

    '=========================================================================================================================
    'Öffnet die *.SH1.SH1_U
    '=========================================================================================================================
    Sub STDH_OeffneSH1(ByRef piDummy As Short)

        ' Keeps the caller's marker; it is written back at the end, so the error line names the
        ' innermost running routine.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032002

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        ' The file name is the profile group from CSaftmerk.sProfGrpH plus a fixed suffix, e.g.
        ' group "AB" gives "AB1.SH1_U"; Path.Combine places it in the standard folder whether or
        ' not StdPath ends with a separator.
        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "1.SH1_U"
        sPfad = System.IO.Path.Combine(SystemSettings.Instance.StdPath, sCDateiAbMerkmass)
        ' BtrOpen returns 0 on success; only then is slot 1 marked open, and any other status
        ' leaves TPoffen(1) unchanged.
        iCD = BtrOpen(gtTPblk(1).y, sPfad)
        If (iCD = 0) Then
            TPoffen(1) = True
        Else
            ' The status is offset by 100 when reported, so status 12 is logged as 112; the third
            ' argument (5 here, 6 to 11 in the routines below) tells which file failed, and only
            ' the bare file name is passed.
            ALLG_FEHL_aufnehmen(2, 101, 5, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Öffnet die *.SH2.SH2_U
    '=========================================================================================================================
    Sub STDH_OeffneSH2(ByRef piDummy As Short)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032004

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "2.SH2_U"
        sPfad = System.IO.Path.Combine(SystemSettings.Instance.StdPath, sCDateiAbMerkmass)
        iCD = BtrOpen(gtTPblk(2).y, sPfad)
        If (iCD = 0) Then
            TPoffen(2) = True
        Else
            ALLG_FEHL_aufnehmen(2, 101, 6, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Öffnet die *.SH3.SH3_U
    '=========================================================================================================================
    Sub STDH_OeffneSH3(Optional ByRef piDummy As Short = 0)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032006

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "3.SH3_U"
        sPfad = System.IO.Path.Combine(SystemSettings.Instance.StdPath, sCDateiAbMerkmass)
        iCD = BtrOpen(gtTPblk(3).y, sPfad)
        If (iCD = 0) Then
            TPoffen(3) = True
        Else
            ALLG_FEHL_aufnehmen(2, 101, 7, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Öffnet die *.SH4.SH4_U
    '=========================================================================================================================
    Sub STDH_OeffneSH4(Optional ByRef piDummy As Short = 0)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032008

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "4.SH4_U"
        sPfad = System.IO.Path.Combine(SystemSettings.Instance.StdPath, sCDateiAbMerkmass)
        ' The full path is logged before the open attempt, so it is on record even when the open
        ' fails.
        Loggen("opensh4:" & sPfad)
        iCD = BtrOpen(gtTPblk(4).y, sPfad)
        If (iCD = 0) Then
            TPoffen(4) = True
        Else
            ALLG_FEHL_aufnehmen(2, 101, 8, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Öffnet die *.SH5.SH5_U
    '=========================================================================================================================
    Sub STDH_OeffneSH5(ByRef piDummy As Short)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032010

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "5.SH5_U"
        ' Unlike most routines here, the path is plain concatenation, so StdPath must end with a
        ' directory separator for the file to be looked up inside that folder.
        sPfad = SystemSettings.Instance.StdPath & sCDateiAbMerkmass
        iCD = BtrOpen(gtTPblk(5).y, sPfad)
        If (iCD = 0) Then
            TPoffen(5) = True
        Else
            ALLG_FEHL_aufnehmen(2, 101, 9, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Öffnet die *.SH6.SH6_U
    '=========================================================================================================================
    Sub STDH_OeffneSH6(ByRef piDummy As Short)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032012

        Dim iCD As Short
        Dim sCDateiAbMerkmass As String = String.Empty
        Dim sPfad As String = String.Empty

        sCDateiAbMerkmass = CSaftmerk.sProfGrpH & "6.SH6_U"
        sPfad = System.IO.Path.Combine(SystemSettings.Instance.StdPath, sCDateiAbMerkmass)
        iCD = BtrOpen(gtTPblk(6).y, sPfad)
        If (iCD = 0) Then
            TPoffen(6) = True
        Else
            ' Error numbers run from 5 for SH1 to 10 for SH6, i.e. file number plus 4, with 11 for
            ' XH0.
            ALLG_FEHL_aufnehmen(2, 101, 10, sCDateiAbMerkmass, iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '==================================================================================================================
    'Öffnet die *.XH0.XH0_U
    ''==================================================================================================================
    Sub STDH_OeffneXH0(Optional ByRef piDummy As Short = 0)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6032014

        Dim iCD As Short
        Dim sCDatei As String
        ' The capacity is the folder length plus the 9 characters of "STD.XH0" and "_U", so the
        ' builder holds the whole path without growing.
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(SystemSettings.Instance.StdPath.Length + 9)

        ' This name does not depend on the profile group, and as with SH5 the folder is joined by
        ' concatenation, so StdPath needs a trailing separator.
        sb.Append(SystemSettings.Instance.StdPath) : sb.Append("STD.XH0") : sb.Append("_U")
        sCDatei = sb.ToString()
        iCD = BtrOpen(gtTPblk(7).y, sCDatei)

        If (iCD = 0) Then
            TPoffen(7) = True
        Else
            ' GetFileName strips the folder so the error entry carries just the file name,
            ' matching the other routines.
            ALLG_FEHL_aufnehmen(2, 101, 11, System.IO.Path.GetFileName(sCDatei), iCD + 100)
            ALLG_FEHL_auswerten()
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

#End Region
End Module
