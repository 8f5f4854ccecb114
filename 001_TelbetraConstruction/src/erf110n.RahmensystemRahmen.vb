' Parses a frame block from the sequential input, read as key/data pairs through Input_C and
' STDK_HoleDaten, into the SSKrsysp table, whose count is SSKz.iBsysProf. STDK_Rahmensystem_Rahmen
' adds one entry for each frame row or doubling row and hands the reading to
' STDK_Rahmensystem_Rahmen_Rahmenzeile. That method fills the entry and collects the main rows'
' connection texts in a shared array. After "/Rahmen", the outer method joins those texts in pairs
' into corner pointers for the rows at positions 1 to 4.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text

Partial Public Module erf110n

    '###################################################################################
    '# Systemerkennung                                                            '# K3 #
    '###################################################################################
#Region "Systemerkennung"
    Public Sub STDK_Rahmensystem_Rahmen()
        ' Each method stores its own code in csFehlerzeile and puts the caller's value back on
        ' exit.
        Dim lAltFlz As Integer : lAltFlz = csFehlerzeile : csFehlerzeile = 6023176
        ' iLage(L) holds the SSKrsysp index of the main row at position L (1 to 4), and 0 means
        ' there is no such row. sVerb gets the LU text of position L at slot 2L-1 and its RO text
        ' at slot 2L.
        Dim iLage() As Short : ReDim iLage(4)
        Dim sVerb(8) As String : Initialize(sVerb, "")
        Dim sKey, sZeile, sData As String : sKey = "" : sZeile = "" : sData = ""
        Dim yWas As Byte

        Do While Not EOF_C()

            sZeile = Input_C() : STDK_HoleDaten(sZeile, sKey, sData)

            Select Case sKey

            Case "Rahmenzeile"

                ' The count is raised before the call because the row parser takes SSKz.iBsysProf
                ' as the index of its entry.
                SSKz.iBsysProf = SSKz.iBsysProf + 1 : ReDim Preserve SSKrsysp(SSKz.iBsysProf) : Initialize(SSKrsysp)
                yWas = 0
                STDK_Rahmensystem_Rahmen_Rahmenzeile(yWas, iLage, sVerb)

            Case "Aufdopplungzeile"

                SSKz.iBsysProf = SSKz.iBsysProf + 1 : ReDim Preserve SSKrsysp(SSKz.iBsysProf) : Initialize(SSKrsysp)
                yWas = 1
                STDK_Rahmensystem_Rahmen_Rahmenzeile(yWas, iLage, sVerb)

            Case "/Rahmen"
                Exit Do
            End Select

        Loop

        Dim iI As Short
        For iI = 1 To 8
            ' Empty texts and texts of spaces become "--", so both halves of each corner key are
            ' filled.
            If sVerb(iI) <= Space$(Len(sVerb(iI))) Then sVerb(iI) = "--"
        Next iI

        ' Each corner is shared by two neighbouring positions and gets the same key in both. For
        ' example, position 1's first corner (3 RO / 1 LU) is also position 3's second corner.
        If iLage(1) > 0 Then
            With SSKrsysp(iLage(1))
                .yEckPtr(1) = STDK_Eckverb(False, sVerb(6) & "/" & sVerb(1))
                .yEckPtr(2) = STDK_Eckverb(False, sVerb(8) & "/" & sVerb(2))
            End With
        End If

        If iLage(2) > 0 Then
            With SSKrsysp(iLage(2))
                .yEckPtr(1) = STDK_Eckverb(False, sVerb(7) & "/" & sVerb(4))
                .yEckPtr(2) = STDK_Eckverb(False, sVerb(5) & "/" & sVerb(3))
            End With
        End If

        If iLage(3) > 0 Then
            With SSKrsysp(iLage(3))
                .yEckPtr(1) = STDK_Eckverb(False, sVerb(5) & "/" & sVerb(3))
                .yEckPtr(2) = STDK_Eckverb(False, sVerb(6) & "/" & sVerb(1))
            End With
        End If

        If iLage(4) > 0 Then
            With SSKrsysp(iLage(4))
                .yEckPtr(1) = STDK_Eckverb(False, sVerb(8) & "/" & sVerb(2))
                .yEckPtr(2) = STDK_Eckverb(False, sVerb(7) & "/" & sVerb(4))
            End With
        End If

        csFehlerzeile = lAltFlz : Exit Sub
    End Sub


    Public Sub STDK_Rahmensystem_Rahmen_Rahmenzeile(ByRef pyWas As Byte, ByRef piLage() As Short, ByRef psVerb() As String)
        Dim lAltFlz As Integer : lAltFlz = csFehlerzeile : csFehlerzeile = 6023178
        Dim iI As Short

        Dim sKey, sZeile, sData As String : sKey = "" : sZeile = "" : sData = ""
        Dim sVerb(2) As String : Initialize(sVerb, "")
        Dim sHauptprofil, sHauptprofilvariante As String : sHauptprofil = "" : sHauptprofilvariante = ""
        ' iNr stays on this row's entry even after a nested doubling row adds another entry.
        Dim iNr As Short : iNr = SSKz.iBsysProf

        Do While Not EOF_C()

            sZeile = Input_C() : STDK_HoleDaten(sZeile, sKey, sData)

            Select Case sKey
            Case "Lage"
                SSKrsysp(iNr).yLage = StringTools.Val(sData)
                SSKrsysp(iNr).yWas = pyWas
                If pyWas = 0 Then
                    If (SSKrsysp(iNr)).yLage > 0 And (SSKrsysp(iNr)).yLage <= 4 Then
                        ' Only main rows (pyWas 0) with a position from 1 to 4 are registered.
                        piLage((SSKrsysp(iNr)).yLage) = iNr
                    End If
                End If

            Case "Lagebezug"
                SSKrsysp(iNr).iLageBezug = StringTools.Val(sData)
                SSKrsysp(iNr).yWas = pyWas
                ' A doubling row takes its position from the entry just before it, which for a
                ' nested row is its parent.
                If pyWas = 1 Then SSKrsysp(iNr).yLage = SSKrsysp(iNr - 1).yLage

            Case "FlagKopplung"
                SSKrsysp(iNr).bBeiRiegelKopplungNehmen = (sData = "1")

            Case "VerbLU"
                sVerb(1) = sData
                If pyWas = 0 Then
                    If (SSKrsysp(iNr).yLage > 0) And (SSKrsysp(iNr).yLage <= 4) Then
                        ' For example, position 3 puts LU in slot 5, and RO goes to slot 6.
                        psVerb((SSKrsysp(iNr).yLage - 1) * 2 + 1) = sData
                    End If
                Else
                    ' A doubling row builds its own corner key at once, with two spaces as the
                    ' second half.
                    SSKrsysp(iNr).yEckPtr(1) = STDK_Eckverb(False, sVerb(1) & "/  ")
                End If

            Case "VerbRO"
                sVerb(2) = sData
                If pyWas = 0 Then
                    If (SSKrsysp(iNr).yLage > 0) And (SSKrsysp(iNr).yLage <= 4) Then
                        psVerb(SSKrsysp(iNr).yLage * 2) = sData
                    End If
                Else
                    SSKrsysp(iNr).yEckPtr(2) = STDK_Eckverb(False, sVerb(2) & "/  ")
                End If

            Case "Profil"
                sHauptprofil = sData

            Case "Profilvariante"
                sHauptprofilvariante = sData

            Case "HauptProfil"
                ' This uses the Profil and Profilvariante values read so far, so those keys must
                ' come before HauptProfil.
                SSKrsysp(iNr).iStdPtr = STDK_Hauptprofil(sHauptprofil, False, sHauptprofilvariante)
                STDK_AutoZulInSystem_Hinzu(1, SSKrsysp(iNr).iStdPtr)

            Case "HauptprofilFormel"
                iI = iI + 1
                ' iI starts at 0, so the first formula gets the LU text and the second gets the RO
                ' text. iStdPtr must already be set by HauptProfil.
                STDK_HauptprofilFormel(SSKhp(SSKhpv(SSKrsysp(iNr).iStdPtr).iPtrHP).iPtrFormel, sVerb(iI), False, "", 0, 0, 0, 0, 0, 0, 0, "")

            Case "Aufdopplungzeile"

                SSKz.iBsysProf = SSKz.iBsysProf + 1 : ReDim Preserve SSKrsysp(SSKz.iBsysProf) : Initialize(SSKrsysp)
                ' Nested doubling rows are read by recursion, and reading here continues after
                ' their closing key.
                STDK_Rahmensystem_Rahmen_Rahmenzeile(1, piLage, psVerb)

            Case "/Rahmenzeile"
                Exit Do

            Case "/Aufdopplungzeile"
                Exit Do
            End Select

        Loop

        csFehlerzeile = lAltFlz : Exit Sub
    End Sub
#End Region


    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Public Sub STDK_Service_Close(ByRef psDatei As String)
        Dim lAltFlz As Integer : lAltFlz = csFehlerzeile : csFehlerzeile = 6023180

        ' With an empty name the input is only closed; otherwise the named file is also deleted.
        Close_I() : If psDatei <> "" Then Kill(psDatei)

        csFehlerzeile = lAltFlz : Exit Sub
    End Sub

End Module
