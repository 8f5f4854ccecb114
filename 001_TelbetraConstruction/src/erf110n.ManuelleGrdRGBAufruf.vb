Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n

    ''' <summary>Dienst "RGBInnen/Aussen" (40) und "PaletteDrucktext" (17).</summary>
    Const kiServiceKunstRGBInnenAussen As Int16 = 40

    ''' <summary>
    ''' Holt die RGB-Werte der Ausführung piAusfNr vom Dienst "RGBInnen/Aussen" und legt sie in
    ''' CSaftmerk.iRGB(Seite, piAusfNr, 0..2) ab (Seite 2 außen, 1 innen; "RGBaussen"/"RGBinnen"
    ''' wie im Grund-/Ausführungsdatenblock, Werte "r-g-b"). pbAusSSAausf: Beschichtungsart,
    ''' Beschichter und Paletten kommen aus SSAausf(0), sonst aus der handgemischten Ausführung
    ''' bzw. (pbRolladen) der Rollladenausführung. pbNurInnen: nur die Innenseite übernehmen
    ''' (zweiter Aufruf mit Lage 2).
    ''' </summary>
    Public Sub STDK_ManuelleGrdRGB_Aufruf(ByVal piAusfNr As Short, ByVal pbAusSSAausf As Boolean, ByVal pbNurInnen As Boolean, ByVal pbRolladen As Boolean)
        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023298

        Dim iAnz As Short = 0
        Dim sPara(1) As String
        Utility.Initialize(sPara, String.Empty)
        STDK_ParameterHinzu(CStr(piAusfNr), iAnz, sPara)
        If pbAusSSAausf Then
            STDK_ParameterHinzu(CStr(SSAausf(0).iLage), iAnz, sPara)
            STDK_ParameterHinzu(CStr(SSAausf(0).iBeschichtArt), iAnz, sPara)
            STDK_ParameterHinzu(SSAausf(0).sBeschichter(0), iAnz, sPara)
            STDK_ParameterHinzu(SSAausf(0).sBeschichter(1), iAnz, sPara)
            STDK_ParameterHinzu(SSAausf(0).sAusfPalette(0), iAnz, sPara)
            STDK_ParameterHinzu(SSAausf(0).sAusfPalette(1), iAnz, sPara)
        ElseIf pbRolladen Then
            STDK_ParameterHinzu(CStr(CSaftmerk.iRollAusfuehrungStd(piAusfNr - 29S)), iAnz, sPara)
        ElseIf piAusfNr >= 1 AndAlso piAusfNr <= 3 Then
            STDK_ParameterHinzu(CStr(CSaftmerk.iAusfMawiHand(piAusfNr)), iAnz, sPara)
        End If

        Dim sDatei As String = String.Empty
        Dim iStatus As Short
        STDK_Service_Open(kiServiceKunstRGBInnenAussen, 0, String.Empty, iAnz, sPara, sDatei, iStatus, 0, "", "")
        If iStatus <> 0 Then
            csFehlerzeile = plFehlerzeile
            Exit Sub
        End If

        Dim sZeile As String
        Dim sWas As String = String.Empty
        Dim sWert As String = String.Empty
        Dim iSeite As Short
        Dim i As Short
        Do While Not EOF_C()
            sZeile = Input_C()
            STDK_HoleDaten(sZeile, sWas, sWert)
            Select Case sWas
                Case "RGBaussen", "RGBinnen"
                    iSeite = If(sWas = "RGBaussen", 2S, 1S)
                    If pbNurInnen AndAlso iSeite = 2 Then Continue Do
                    If InStr(sWert, "-") > 0 Then
                        Dim arr As String() = Split(sWert, "-")
                        For i = 0 To CShort(Math.Min(2, UBound(arr)))
                            CSaftmerk.iRGB(iSeite, piAusfNr, i) = CShort(Val(arr(i)))
                        Next i
                        CSaftmerk.bRGBda(iSeite, piAusfNr) = True
                    End If
            End Select
        Loop
        STDK_Service_Close(sDatei)

        csFehlerzeile = plFehlerzeile
    End Sub

    ''' <summary>
    ''' Holt die Drucktexte der Paletten des Objekts piIdxObj (2 bis 4, CSaftmerk.sAusfPalette
    ''' Zeile piIdxObj - 2; Seite 0 außen, 1 innen) vom Dienst "PaletteDrucktext" und legt sie
    ''' in sAusfDrucktextA/I und sAusfDrucktextVarA/I ab.
    ''' </summary>
    Public Sub STDK_PaletteDrucktext(ByVal piIdxObj As Short)
        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023302

        Dim iObj As Short = piIdxObj - 2S
        Dim iSeite As Short
        For iSeite = 0 To 1
            Dim sPalette As String = Trim(CSaftmerk.sAusfPalette(iObj, iSeite))
            If sPalette = String.Empty Then Continue For

            Dim iAnz As Short = 0
            Dim sPara(1) As String
            Utility.Initialize(sPara, String.Empty)
            STDK_ParameterHinzu(sPalette, iAnz, sPara)
            Dim sDatei As String = String.Empty
            Dim iStatus As Short
            STDK_Service_Open(kiServiceKunstPaletteDrucktext, 0, String.Empty, iAnz, sPara, sDatei, iStatus, 0, "", "")
            If iStatus <> 0 Then Continue For

            Dim sWas As String = String.Empty
            Dim sWert As String = String.Empty
            Do While Not EOF_C()
                STDK_HoleDaten(Input_C(), sWas, sWert)
                Dim iZeile As Short = -1
                Dim bVar As Boolean = False
                Select Case sWas
                    Case "Drucktext1" : iZeile = 0
                    Case "Drucktext2" : iZeile = 1
                    Case "DrucktextVar1" : iZeile = 0 : bVar = True
                    Case "DrucktextVar2" : iZeile = 1 : bVar = True
                End Select
                If iZeile < 0 Then Continue Do
                If iSeite = 0 Then
                    If bVar Then CSaftmerk.sAusfDrucktextVarA(iObj, iZeile) = sWert Else CSaftmerk.sAusfDrucktextA(iObj, iZeile) = sWert
                Else
                    If bVar Then CSaftmerk.sAusfDrucktextVarI(iObj, iZeile) = sWert Else CSaftmerk.sAusfDrucktextI(iObj, iZeile) = sWert
                End If
            Loop
            STDK_Service_Close(sDatei)
        Next iSeite

        csFehlerzeile = plFehlerzeile
    End Sub

    ''' <summary>
    ''' Übernimmt die gelesenen Rahmen- und Einlegerzeilen des Flügelsystems (je Flügel j: 1
    ''' innen, 2 außen, 3 zweiter Innenflügel) in die Profiltabelle SSKfsysp und setzt Zeiger und
    ''' Anzahl der aktuellen Flügelsystemvariante. Die Eckverbindungen der Standardlagen 1 bis 4
    ''' (psVerb: LU an (Lage-1)*2+1, RO an Lage*2) werden dabei zu Eckverbindungszeigern.
    ''' </summary>
    Sub STDK_Fluegelsystem_Belegung(ByRef pyLage As Byte(,), ByRef psVerb As String(,), ByRef piAnz As Short(), ByRef ptRahmen As TKSflgsystemProfil(,))
        Dim hFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023122

        Dim j As Short
        Dim k As Short
        For j = 1 To 3
            If piAnz(j) <= 0 Then Continue For
            SSKfsysv(SSKz.iFsysVar).iFptr(j) = SSKz.iFsysProf + 1S
            SSKfsysv(SSKz.iFsysVar).iFanz(j) = piAnz(j)
            For k = 1 To piAnz(j)
                SSKz.iFsysProf = SSKz.iFsysProf + 1S
                ReDim Preserve SSKfsysp(SSKz.iFsysProf)
                Utility.Initialize(SSKfsysp)
                SSKfsysp(SSKz.iFsysProf) = ptRahmen(j, k).Clone()
                Dim yLage As Byte = ptRahmen(j, k).yLage
                If ptRahmen(j, k).yWas = 0 AndAlso yLage >= 1 AndAlso yLage <= 4 Then
                    Dim sLU As String = psVerb(j, (yLage - 1) * 2 + 1)
                    Dim sRO As String = psVerb(j, yLage * 2)
                    If sLU <> String.Empty Then SSKfsysp(SSKz.iFsysProf).yEckPtr(1) = CByte(STDK_Eckverb(False, sLU & "/--"))
                    If sRO <> String.Empty Then SSKfsysp(SSKz.iFsysProf).yEckPtr(2) = CByte(STDK_Eckverb(False, sRO & "/--"))
                End If
            Next k
        Next j

        csFehlerzeile = hFehlerzeile
    End Sub

End Module
