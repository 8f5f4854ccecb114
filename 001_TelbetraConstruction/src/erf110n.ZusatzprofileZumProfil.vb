' Reads tagged key/value records from the erfz99 input stream and stores them in the shared arrays
' SSKzpOb and SSKbpdivar, whose current counts are kept in SSKz. Every routine loops on
' erfz99.Input_C until EOF_C and splits each record with STDK_HoleDaten. It then dispatches on the
' key. The block readers stop at their closing tag, so a nested block is read by calling its
' sub-reader, which consumes records up to its own closing tag before the outer loop resumes.
' STDK_ZusatzprofileZumProfil appends one SSKzpOb entry per Zusatzzeile block and lets the line
' reader fill it, while STDK_BGRP_DichtungsVariante caches service replies in SSKbpdivar and fills
' their criteria through its Kriterium reader. Each routine swaps its own code into csFehlerzeile
' on entry and restores the caller's value before it returns.
Imports Telbetra.Construction.Text

Partial Public Module erf110n

    Sub STDK_ZusatzprofileZumObjekt_Zusatzzeile()
        Const csFehler = 6023284
        Dim csFehlerAltZeile As Integer
        Dim iSATyp As Short
        Dim sSatz As String, sSchl As String, sWert As String
        Dim sProfK As String, sProfVar As String

        ' Saved so the caller's error-line code can be put back; every exit path below restores
        ' it.
        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        sSchl = String.Empty
        sSatz = String.Empty
        sWert = String.Empty
        sProfK = String.Empty
        sProfVar = String.Empty

        ' The target index is captured once at entry, so the caller must already have grown
        ' SSKzpOb; this routine writes only to the entry that was last when it was called.
        iSATyp = SSKz.iZpObj

        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            STDK_HoleDaten(sSatz, sSchl, sWert)

            Select Case sSchl
                Case "Formel"
                    ' Decimal commas become dots and the text is upper-cased, e.g. "l,5*a" is
                    ' stored as "L.5*A".
                    sWert = Replace(sWert, ",", ".")
                    SSKzpOb(iSATyp).sFormel = StringTools.UCase(sWert)

                Case "Winkel"
                    SSKzpOb(iSATyp).yWinkel = StringTools.Val(sWert)

                Case "Lage"
                    SSKzpOb(iSATyp).yLage = StringTools.Val(sWert)

                Case "Online"
                    SSKzpOb(iSATyp).sOnline = sWert

                    '#A0563
                Case "Eigenschaftkey"
                    SSKzpOb(iSATyp).sEigenKey = sWert

                Case "WertKey"
                    SSKzpOb(iSATyp).sEigenWert = sWert
                    '#A0563 ENDE

                Case "Operator"
                    ' The read value is stored shifted by 4, e.g. "1" is stored as 5; CShort
                    ' rounds a fractional value first.
                    SSKzpOb(iSATyp).iOperator = CShort(StringTools.Val(sWert)) + 4 '#4226

                Case "Montageart"
                    SSKzpOb(iSATyp).iLieferArt = StringTools.Val(sWert)

                Case "Profil"
                    ' Profil and Profilvariante are only buffered for the profile-type key that
                    ' follows, so they must appear before it in the block; otherwise an empty
                    ' string is passed on.
                    sProfK = sWert


                Case "Profilvariante"
                    sProfVar = sWert

                Case "HauptProfil"
                    ' Each profile-type key sets the type letter, resolves the buffered key to a
                    ' pointer through its own lookup, and registers that pointer with
                    ' STDK_AutoZulInSystem_Hinzu under the number 2 (HauptProfil), 3 (Glasleiste),
                    ' 4 (DichtProfil), 5 (Verstaerkung) or 6 (ZusatzProfil).
                    SSKzpOb(iSATyp).sProfArt = "H"c
                    ' Only this case uses the buffered variant; Glasleiste passes a fixed 0 in
                    ' that position.
                    SSKzpOb(iSATyp).iStdPtr = STDK_Hauptprofil(sProfK, False, sProfVar)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(2, SSKzpOb(iSATyp).iStdPtr)

                Case "Glasleiste"
                    SSKzpOb(iSATyp).sProfArt = "G"c
                    SSKzpOb(iSATyp).iStdPtr = STDK_GlasLeiste(sProfK, False, 0)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(3, SSKzpOb(iSATyp).iStdPtr)

                Case "DichtProfil"
                    SSKzpOb(iSATyp).sProfArt = "D"c
                    SSKzpOb(iSATyp).iStdPtr = STDK_Dichtprofil(sProfK, False)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(4, SSKzpOb(iSATyp).iStdPtr)

                Case "Verstaerkung"
                    SSKzpOb(iSATyp).sProfArt = "V"c
                    SSKzpOb(iSATyp).iStdPtr = STDK_Verstaerkung(sProfK, False)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(5, SSKzpOb(iSATyp).iStdPtr)

                Case "ZusatzProfil"
                    SSKzpOb(iSATyp).sProfArt = "Z"c
                    SSKzpOb(iSATyp).iStdPtr = STDK_Zusatzprofil(sProfK, False)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(6, SSKzpOb(iSATyp).iStdPtr)

                ' The closing tag ends the block; without it the loop consumes the rest of the
                ' input.
                Case "/Zusatzzeile" : Exit Do

            End Select
        Loop

        csFehlerzeile = csFehlerAltZeile
    End Sub

    ''' <summary>
    ''' piPtr receives the index of the first entry this block appends and piAnz the number
    ''' appended; with no Zusatzzeile both come back 0.
    ''' </summary>
    Sub STDK_ZusatzprofileZumProfil(ByRef piPtr As Short, ByRef piAnz As Short)
        Const csFehler = 6023286
        Dim csFehlerAltZeile As Integer
        Dim sSchl As String, sWert As String, sSatz As String


        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        sSchl = String.Empty
        sWert = String.Empty
        sSatz = String.Empty


        ' Example: with SSKz.iZpObj = 3 on entry and two Zusatzzeile blocks, piPtr = 4, piAnz = 2
        ' and SSKz.iZpObj ends at 5.
        piPtr = SSKz.iZpObj + 1
        piAnz = 0

        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            STDK_HoleDaten(sSatz, sSchl, sWert)

            Select Case sSchl
                Case "Zusatzzeile"
                    piAnz = piAnz + 1
                    ' The counter is raised before the line reader runs because that reader writes
                    ' to SSKzpOb(SSKz.iZpObj), which is the entry created here.
                    SSKz.iZpObj = SSKz.iZpObj + 1
                    ReDim Preserve SSKzpOb(SSKz.iZpObj)
                    Utility.Initialize(SSKzpOb)
                    STDK_ZusatzprofileZumProfil_Zusatzzeile()
                Case "/Zusatzprofile"
                    Exit Do
            End Select
        Loop
        ' piPtr was preset to the next index; it is reset so that an empty block does not point
        ' past the last entry.
        If piAnz = 0 Then
            piPtr = 0
        End If

        csFehlerzeile = csFehlerAltZeile
    End Sub


    ''' <summary>
    ''' Reads the same keys as the object variant, but writes to the current last entry
    ''' SSKzpOb(SSKz.iZpObj) and resolves only ZusatzProfil; Profilvariante and the other
    ''' profile-type keys are ignored here.
    ''' </summary>
    Sub STDK_ZusatzprofileZumProfil_Zusatzzeile()
        Const csFehler = 6023288
        Dim csFehlerAltZeile As Integer
        Dim sSchl As String, sWert As String, sSatz As String
        Dim sStdProfil As String


        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        sSchl = String.Empty
        sWert = String.Empty
        sSatz = String.Empty
        sStdProfil = String.Empty


        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            STDK_HoleDaten(sSatz, sSchl, sWert)

            Select Case sSchl
                Case "Formel"
                    sWert = Replace(sWert, ",", ".")
                    SSKzpOb(SSKz.iZpObj).sFormel = StringTools.UCase(sWert)

                Case "Winkel"
                    SSKzpOb(SSKz.iZpObj).yWinkel = StringTools.Val(sWert)

                Case "Lage"
                    SSKzpOb(SSKz.iZpObj).yLage = StringTools.Val(sWert)

                Case "Online"
                    SSKzpOb(SSKz.iZpObj).sOnline = sWert

                    '#A0563
                Case "Eigenschaftkey"
                    SSKzpOb(SSKz.iZpObj).sEigenKey = sWert

                Case "WertKey"
                    SSKzpOb(SSKz.iZpObj).sEigenWert = sWert
                    '#A0563 ENDE

                Case "Operator"
                    SSKzpOb(SSKz.iZpObj).iOperator = CShort(StringTools.Val(sWert)) + 4 '#4226

                Case "Montageart"
                    SSKzpOb(SSKz.iZpObj).iLieferArt = StringTools.Val(sWert)

                Case "Profil"
                    ' Buffered for the ZusatzProfil key, which therefore has to follow it.
                    sStdProfil = sWert

                Case "ZusatzProfil"
                    SSKzpOb(SSKz.iZpObj).sProfArt = "Z"c
                    SSKzpOb(SSKz.iZpObj).iStdPtr = STDK_Zusatzprofil(sStdProfil, False)
                    '#H380: durchgängige Beschriftung auto aktivieren 16.02.2018
                    STDK_AutoZulInSystem_Hinzu(6, SSKzpOb(SSKz.iZpObj).iStdPtr)


                Case "/Zusatzzeile"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csFehlerAltZeile
    End Sub


    ''' <summary>
    ''' Opens the service with an empty parameter list and scans the reply for ExistPrfGrp or
    ''' ExistSerie. A value of "0" for either stops the scan with error 104, which is recorded
    ''' together with the profile group and series from CSaftmerk and evaluated at once.
    ''' </summary>
    Sub STDK_PruefeProfilGruppeSerie()
        ' --------------------------------------------
        '
        '	prüft, ob mit der angegebenen Serie
        '	eine Konstruktion möglich ist
        '
        Const csFehler = 6023290
        Dim csFehlerAltZeile As Integer
        Dim sSchl As String, sWert As String, sSatz As String

        Dim ihandle As String
        Dim sParaP() As String
        Dim iErrP As Short

        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        ihandle = String.Empty
        sSchl = String.Empty
        sSatz = String.Empty
        sWert = String.Empty

        ' sParaP holds indices 0 and 1, and both are set empty before the call.
        ReDim sParaP(1)
        Utility.Initialize(sParaP, String.Empty)

        STDK_Service_Open(110, 2, String.Empty, 0, sParaP, ihandle, iErrP, 0, "", "") '#4081
        ' An open failure is recorded only when xiProgramm = 1, and the routine then returns
        ' without reading anything or closing the handle.
        If iErrP <> 0 Then
            '   Fehlermeldung Serie !
            If xiProgramm = 1 Then
                Call ALLG_FEHL_aufnehmen(2, 1000, 12, String.Empty, iErrP, False)
            End If

            csFehlerzeile = csFehlerAltZeile
            Exit Sub
        End If

        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            STDK_HoleDaten(sSatz, sSchl, sWert)


            ' Any other key is skipped; if neither key reports "0", the loop reads to the end of
            ' the input.
            If sSchl = "ExistPrfGrp" OrElse sSchl = "ExistSerie" Then
                If sWert = "0" Then
                    iErrP = 104
                    Exit Do
                End If
            End If
        Loop

        ' Closed before the error is reported, so the handle is released whatever the scan found.
        STDK_Service_Close(ihandle)

        ' After a successful open iErrP is 0, so only the 104 set in the loop reaches this branch.
        If iErrP > 0 Then
            'Fehlermeldung ausgeben
            Call ALLG_FEHL_aufnehmen(2, 1000, 12, CSaftmerk.sProfGrpK & " / " & CSaftmerk.sSerie, iErrP, False)
            Call ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = csFehlerAltZeile
    End Sub

    ''' <summary>
    ''' Returns the SSKbpdivar index for the piStdPtr, piAusfNr, piVarNr triple. It returns 0 when
    ''' the variant does not exist, has Steuerkode 1, or the service cannot be opened.
    ''' </summary>
    Function STDK_BGRP_DichtungsVariante(ByRef piStdPtr As Short, ByRef piAusfNr As Short, ByRef piVarNr As Short) As Short
        Const csFehler = 6023292
        Dim csFehlerAltZeile As Integer
        Dim iAnzDiVa As Short
        Dim iKrit As Short
        Dim err As Short
        Dim iErrP As Short
        Dim ihandle As String
        Dim sSchl As String, sWert As String, sSatz As String
        Dim sParaP() As String
        Dim sKbez As String
        Dim sProfKFarbl As String

        Dim bNichtExist As Boolean


        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        ihandle = String.Empty
        sSchl = String.Empty
        sSatz = String.Empty
        sWert = String.Empty
        sKbez = String.Empty
        sProfKFarbl = String.Empty
        STDK_BGRP_DichtungsVariante = 0

        ' Cache lookup: each triple is queried from the service once, and later calls answer from
        ' the stored entry, including negative ones, without calling the service. Example: an
        ' entry with bExist True and ySteuerkode 1 yields 0 here, just as it did on the first
        ' call.
        For iAnzDiVa = 1 To SSKz.iBpDiVar
            If (SSKbpdivar(iAnzDiVa).iPtrProf = piStdPtr) And
              (SSKbpdivar(iAnzDiVa).iAusfNr = piAusfNr) And
              (SSKbpdivar(iAnzDiVa).iVarNr = piVarNr) Then

                If SSKbpdivar(iAnzDiVa).bExist Then
                    If SSKbpdivar(iAnzDiVa).ySteuerkode <> 1 Then STDK_BGRP_DichtungsVariante = iAnzDiVa
                End If

                csFehlerzeile = csFehlerAltZeile
                Exit Function
            End If
        Next

        ReDim sParaP(1)
        Utility.Initialize(sParaP, String.Empty)

        ' The parameters are added in this order: the sKbez of the main profile reached through
        ' SSKhpv(piStdPtr).iPtrHP, piAusfNr, that profile's yFarbKz, then piVarNr.
        sKbez = SSKhp(SSKhpv(piStdPtr).iPtrHP).sKbez
        sProfKFarbl = SSKhp(SSKhpv(piStdPtr).iPtrHP).yFarbKz

        STDK_ParameterHinzu(sKbez, err, sParaP)
        STDK_ParameterHinzu(CStr(piAusfNr), err, sParaP)
        STDK_ParameterHinzu(sProfKFarbl, err, sParaP)
        STDK_ParameterHinzu(CStr(piVarNr), err, sParaP)

        STDK_Service_Open(54, 0, String.Empty, err, sParaP, ihandle, iErrP, 0, "", "") '#4081
        ' On an open failure the message category depends on xiProgramm (4 when it is 1, otherwise
        ' 2), and 0 is returned with nothing cached.
        If iErrP <> 0 Then
            '   Fehlermeldung
            If xiProgramm = 1 Then
                Call ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, iErrP, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 7007, 12, String.Empty, iErrP, False)
            End If

            csFehlerzeile = csFehlerAltZeile
            Exit Function
        End If

        ' This loop has no closing-tag exit; it always reads to the end of the input.
        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            ' Once Exist has reported "0", the remaining records are still read but ignored, so
            ' the negative entry holds only the triple and bExist.
            If Not bNichtExist Then

                STDK_HoleDaten(sSatz, sSchl, sWert)

                Select Case sSchl
                    Case "Exist"
                        ' A new entry is appended for the triple, and every later key writes to
                        ' SSKbpdivar(SSKz.iBpDiVar), so Exist must come before them in the reply.
                        SSKz.iBpDiVar = SSKz.iBpDiVar + 1
                        ReDim Preserve SSKbpdivar(SSKz.iBpDiVar)
                        Utility.Initialize(SSKbpdivar)

                        SSKbpdivar(SSKz.iBpDiVar).iPtrProf = piStdPtr
                        SSKbpdivar(SSKz.iBpDiVar).iAusfNr = piAusfNr
                        SSKbpdivar(SSKz.iBpDiVar).iVarNr = piVarNr


                        If sWert = "0" Then
                            SSKbpdivar(SSKz.iBpDiVar).bExist = False
                            bNichtExist = True
                        Else
                            SSKbpdivar(SSKz.iBpDiVar).bExist = True
                            STDK_BGRP_DichtungsVariante = SSKz.iBpDiVar
                        End If
                    Case "Kriterium"
                        ' Criteria are numbered from 1 in the order they appear; the sub-reader
                        ' consumes records up to /Kriterium before this loop continues.
                        iKrit = iKrit + 1
                        STDK_BGRP_DichtungsVariante_Kriterium(iKrit)

                    Case "Bestellkode"
                        SSKbpdivar(SSKz.iBpDiVar).sBestellkode = sWert

                    Case "Bestellnummer"
                        SSKbpdivar(SSKz.iBpDiVar).sBestellNr = sWert

                    Case "Steuerkode"
                        SSKbpdivar(SSKz.iBpDiVar).ySteuerkode = StringTools.Val(sWert)

                        ' Steuerkode 1 cancels the positive result, yet the entry stays cached,
                        ' and the lookup above also returns 0 for it.
                        If SSKbpdivar(SSKz.iBpDiVar).ySteuerkode = 1 Then
                            STDK_BGRP_DichtungsVariante = 0
                        End If
                    Case "DTN"
                        SSKbpdivar(SSKz.iBpDiVar).iDoppelteilNr = StringTools.Val(sWert)

                    Case "Preisberechnung"
                        SSKbpdivar(SSKz.iBpDiVar).iPreisberechnung = StringTools.Val(sWert)

                    Case "PreisGrp"
                        SSKbpdivar(SSKz.iBpDiVar).sPrGrp = sWert

                    Case "Preis"
                        SSKbpdivar(SSKz.iBpDiVar).ePreis = StringTools.Val(sWert)

                    Case "Rabattgruppe"
                        SSKbpdivar(SSKz.iBpDiVar).sRabattGrp = sWert

                    Case "Rabatt"
                        SSKbpdivar(SSKz.iBpDiVar).eRabatt = StringTools.Val(sWert)

                End Select
            End If
        Loop

        STDK_Service_Close(ihandle)

        csFehlerzeile = csFehlerAltZeile
    End Function

    ''' <summary>
    ''' Fills tEA(piIdx) of the newest SSKbpdivar entry from DichtKbez and DichtAusfNr records until
    ''' /Kriterium; other keys are ignored.
    ''' </summary>
    Sub STDK_BGRP_DichtungsVariante_Kriterium(ByRef piIdx As Short)
        Const csFehler = 6023294
        Dim csFehlerAltZeile As Integer
        Dim sSchl As String, sWert As String, sSatz As String


        csFehlerAltZeile = csFehlerzeile
        csFehlerzeile = csFehler

        sSchl = String.Empty
        sWert = String.Empty
        sSatz = String.Empty


        Do While Not erfz99.EOF_C()
            sSatz = erfz99.Input_C()

            STDK_HoleDaten(sSatz, sSchl, sWert)

            Select Case sSchl
                Case "DichtKbez"
                    SSKbpdivar(SSKz.iBpDiVar).tEA(piIdx).sKbez = sWert
                Case "DichtAusfNr"
                    SSKbpdivar(SSKz.iBpDiVar).tEA(piIdx).iAusfNr = StringTools.Val(sWert)

                Case "/Kriterium"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csFehlerAltZeile
    End Sub

End Module
