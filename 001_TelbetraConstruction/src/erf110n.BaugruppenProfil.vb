' Reads name/value records from the input stream and builds one profile entry in SSKbp for each
' "Profilnummer" record, attaching it to the current main-profile variant in SSKhpv. Every later
' record writes into the most recently added entry, so a "Profilnummer" must come before that
' profile's other records. Reading stops at the "/BaugruppenProfil" record or at end of input.
' Nested insulation-zone and corner-connection blocks are read by their own routines from the same
' stream.
Option Explicit On
Option Compare Binary



Imports System.Globalization.CultureInfo
Imports Telbetra.Construction.Types.AbgleichsProfilArten
Imports Telbetra.Construction.Types.SektionsAuslenkungen
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.PackageVariables
Imports VB = Microsoft.VisualBasic


Partial Public Module erf110n

    Public Sub STDK_Hauptprofil_Masse_BaugruppenProfil(ByVal pbProfilbaugruppe As Boolean)
        Dim csAlterFehlerPkt As Integer
        Dim ysProfilart As Byte

        ' The previous csFehlerzeile value is saved here and put back at the end, so callers see
        ' their own value again after this sub returns.
        csAlterFehlerPkt = csFehlerzeile
        csFehlerzeile = 6023147

        ' Lives outside the loop, so one "Profilart" applies to every following "Profilnummer"
        ' until another "Profilart" record arrives.
        Dim sBpProfilart As String = String.Empty
        Dim gName As String = String.Empty
        Dim sStr As String = String.Empty
        Dim gData As String = String.Empty

        Do Until EOF_C()
            sStr = Input_C()
            STDK_HoleDaten(sStr, gName, gData)

            Select Case gName
                Case "Profilart"
                    sBpProfilart = gData
                    ' An empty "Profilart" value falls back to "R".
                    If sBpProfilart = "" Then sBpProfilart = "R"

                Case "Profilnummer"
                    ' Grows the array by one and keeps the earlier entries; the new index becomes
                    ' the target of all later field records.
                    SSKz.iBp += 1
                    ReDim Preserve SSKbp(SSKz.iBp)

                    Telbetra.Construction.Utility.Initialize(SSKbp)
                    ' iBpptr is set only while it is still 0, so it keeps the index of the first
                    ' profile added for this variant, while iBpanz goes up by one for each
                    ' profile.
                    If (SSKhpv(SSKz.iHpVar).iBpptr = 0) Then SSKhpv(SSKz.iHpVar).iBpptr = SSKz.iBp
                    SSKhpv(SSKz.iHpVar).iBpanz = SSKhpv(SSKz.iHpVar).iBpanz + 1
                    SSKbp(SSKz.iBp).sKbez = gData
                    ' Outside an assembly profile, the "Profilart" record is ignored and every
                    ' profile becomes type "H".
                    If (pbProfilbaugruppe = True) Then
                        SSKbp(SSKz.iBp).sProfArt = sBpProfilart
                    Else
                        SSKbp(SSKz.iBp).sProfArt = "H"
                    End If
                Case "Profilvariante"
                    ' A variant is kept only for "H" profiles and is dropped for any other type.
                    If (SSKbp(SSKz.iBp).sProfArt = "H") Then
                        SSKbp(SSKz.iBp).sProfvar = gData
                    End If
                Case "ProfildaemmzoneDaten"
                    SSKbp(SSKz.iBp).iPtrDz = STDK_Hauptprofil_Allg_Daemmzone()
                    'Hauptprofil hat keinen Verbinder !
                Case "Gedreht"
                    ' Only the exact text "1" gives True; "0", an empty value or any other text
                    ' gives False.
                    SSKbp(SSKz.iBp).bGedreht = (gData = "1")
                Case "Verbinderkz"
                    SSKbp(SSKz.iBp).bHatVerbinderKz = (gData = "1")
                Case "Verbinderkzauswerten"
                    SSKbp(SSKz.iBp).bVerbinderKzAuswerten = (gData = "1")
                Case "ProfilDaemmzone"
                    SSKbp(SSKz.iBp).bDaemmzone = (gData = "1")
                Case "DichtungsRelevant"
                    SSKbp(SSKz.iBp).bNehmeVglTab = (gData = "1")
                Case "AnextrudierteDichtung"
                    SSKbp(SSKz.iBp).sDichtGll = gData
                Case "Farbzuordnung"
                    ' Val returns 0 for non-numeric text, so a bad value is stored as 0.
                    SSKbp(SSKz.iBp).iFarbZuordnung = CType(Val(gData), Short)
                Case "Massbezug"
                    SSKbp(SSKz.iBp).yMassBezug = CType(Val(gData), Byte)
                Case "EinfuegePunkt"
                    ' Shares the field with "Massbezug", so whichever of the two records comes
                    ' later wins.
                    SSKbp(SSKz.iBp).yMassBezug = CType(Val(gData), Byte)
                Case "Einstandsmass"
                    SSKbp(SSKz.iBp).eEinstand = CType(Val(gData), Single)
                Case "Lage"
                    ysProfilart = CType(Val(gData), Byte)
                    SSKbp(SSKz.iBp).yLage = ysProfilart
                    ' yLageBer starts as a copy of the position and may be replaced by a later
                    ' "Profilkennung" record.
                    SSKbp(SSKz.iBp).yLageBer = ysProfilart
                Case "Profilkennung"
                    If (SSKbp(SSKz.iBp).sProfArt = "H") Then
                        SSKbp(SSKz.iBp).iArtProfil = CType(Val(gData), Short)
                        ' This depends on yMassBezug already being read. For example,
                        ' Profilkennung 1 with Massbezug 0 gives yLageBer 3, Massbezug 2 gives 4,
                        ' and Profilkennung 5 gives 0.
                        If (SSKbp(SSKz.iBp).iArtProfil = 1) Then
                            If SSKbp(SSKz.iBp).yMassBezug = 0 Then 'Festmaß
                                SSKbp(SSKz.iBp).yLageBer = 3
                            Else
                                SSKbp(SSKz.iBp).yLageBer = 4
                            End If
                        Else
                            SSKbp(SSKz.iBp).yLageBer = 0
                        End If
                    End If
                Case "MassketteInnen"
                    ' The flag is inverted: "1" turns the dimension chain off, and any other value
                    ' turns it on.
                    SSKbp(SSKz.iBp).bMasskette(0) = (gData <> "1")
                Case "MassketteAussen"
                    SSKbp(SSKz.iBp).bMasskette(1) = (gData <> "1")
                Case "Eckverbindung"
                    STDK_Hauptprofil_Masse_BaugruppenProfil_EckVb()
                Case "/BaugruppenProfil"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csAlterFehlerPkt

    End Sub

End Module
