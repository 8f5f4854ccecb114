' Reads localized texts from the application resource manager by building keys from a prefix, a
' keyword or four-digit number, an underscore and a running index, and copies the found texts into
' caller arrays or ByRef strings. Each routine saves the shared csFehlerzeile value, sets its own
' code, and restores the saved value before returning, so the nested call from AbfrageText into
' Hilfetexte leaves the outer code in place afterwards.
#Region "Option"
Option Explicit On
#End Region

#Region "Imports"
Imports System.Reflection
Imports System.Resources
Imports Telbetra.Construction.Text
Imports AppResources = Telbetra.Framework.ApplicationServices.Resources
#End Region

Public Module erfmod0

    Private Const klModul As Integer = 500012
    ''' <summary>
    ''' Base for the per-routine codes: 500012 * 1000 = 500012000, and each routine adds its own
    ''' even offset.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

#Region "Funktionen"

    ''' <summary>
    ''' KLAESWOR einer Resource Datei ausgeben
    ''' </summary>
    Public Sub FuellenText(ByVal ptTexte() As Construction.Types.texte, ByVal psKeywort As String, Optional ByVal pbMitKlaeswor As Boolean = True, Optional ByVal pbRauteEntfernen As Boolean = False)
        Const klSub As Integer = klModulID + 2 '500012002
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        Dim iIdx As Short
        Dim pi As Short
        Dim sTelbetraWort As String = String.Empty
        Dim sKeyNr As String = String.Empty

        If pbMitKlaeswor Then
            ' With psKeywort "X" the keys tried are "KLAESWOR_X_1" through "KLAESWOR_X_20", or
            ' "X_1" through "X_20" without the prefix.
            sTelbetraWort = "KLAESWOR_" & psKeywort & "_"
        Else
            sTelbetraWort = psKeywort & "_"
        End If

        Dim sWort As String = String.Empty

        ' Only the first element is filled, so its text array must reach index 20; a missing or
        ' empty resource leaves that slot unchanged.
        With ptTexte(1)

            For iIdx = 1 To 20
                sKeyNr = sTelbetraWort & CStr(iIdx)
                sWort = AppResources.ResourceManager.Default.GetString(sKeyNr)
                If Not String.IsNullOrEmpty(sWort) Then
                    If pbRauteEntfernen Then
                        ' InStr is 1-based and returns 0 when absent, so pi is -1 without "#" and
                        ' 0 when "#" comes first; both keep the whole text. Example "ABC #1":
                        ' InStr gives 5, pi 4, and the result is "ABC".
                        pi = InStr(sWort, "#") - 1
                        If pi > 0 Then
                            'Lage, Falzart eintragen bis # vom Ende an
                            .text(iIdx) = RTrim(Left(sWort, pi))
                        Else
                            'Breite, Hoehe komplette Zahl eintragen
                            .text(iIdx) = sWort.TrimEnd()
                        End If
                    Else
                        .text(iIdx) = sWort.TrimEnd()
                    End If
                End If
            Next

        End With

        csFehlerzeile = iMerkFehlerzeile

    End Sub

#Region "Hilfetext aus Resourcen"
    Public Sub Hilfetexte(ByVal psWas As String, ByVal piHilfeNr As Short, ByRef piAnz As Short, ByRef psTexte() As String)
        Const klSub As Integer = klModulID + 4 '500012004
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        Dim iIdx As Short, pi As Integer
        Dim sKey As String, sKeyNr As String
        Dim ssearch As String, sTelbetraWort As String

        ssearch = String.Empty
        sTelbetraWort = String.Empty
        sKey = String.Empty
        sKeyNr = String.Empty

        ' Found texts are packed from index 1 on, so a gap in the key indices leaves no hole, and
        ' the caller's array must reach index 5.
        piAnz = 0

        'Suchtext bauen aus Nr
        ssearch = "0000"
        sTelbetraWort = CStr(piHilfeNr)
        ' Right-aligns the number in four zero digits: 42 becomes "0042".
        Mid(ssearch, 5 - Len(sTelbetraWort), Len(sTelbetraWort)) = sTelbetraWort
        ' Numbers from 1000 up drop the "KLAESWOR_" prefix; with psWas "A" and 42 the keys are
        ' "KLAESWOR_ERFASSNG.A0042_1" to "_5".
        If piHilfeNr >= 1000 Then
            sTelbetraWort = "ERFASSNG." & psWas & ssearch & "_"
        Else
            sTelbetraWort = "KLAESWOR_ERFASSNG." & psWas & ssearch & "_"
        End If

        Dim sWort As String = String.Empty

        'EnumResourcen holen
        For iIdx = 1 To 5
            sKeyNr = sTelbetraWort & CStr(iIdx)
            sWort = AppResources.ResourceManager.Default.GetString(sKeyNr)
            If Not String.IsNullOrEmpty(sWort) Then
                piAnz = piAnz + 1
                sKey = sWort.TrimEnd()

                pi = InStr(sKey, "#") - 1 'bis # rueckwaerts kopieren
                ' Without "#", or with "#" as first character, the whole trimmed text is kept.
                If pi <= 0 Then pi = Len(sKey)

                psTexte(piAnz) = RTrim(Left(sKey, pi))
            End If
        Next

        csFehlerzeile = iMerkFehlerzeile

    End Sub
#End Region

    Public Sub AbfrageText(ByVal piNr As Short, ByRef psText As String)
        Const klSub As Integer = klModulID + 6 '500012006
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        Dim iIdx As Short, piAnz As Short
        ' Bounds 0 to 5 give room for the up to five texts Hilfetexte writes at indices 1 to 5.
        Dim psTexte(5) As String
        Utility.Initialize(psTexte, String.Empty)
        Dim sText As String = String.Empty

        Hilfetexte("A", piNr, piAnz, psTexte)

        sText = String.Empty
        For iIdx = 1 To piAnz
            sText = sText & psTexte(iIdx)
            If iIdx < piAnz Then
                ' Lines are joined with a carriage return only, with none after the last.
                sText = sText & StringTools.Chr(13)
            End If
        Next

        psText = sText

        csFehlerzeile = iMerkFehlerzeile

    End Sub

    Public Sub VersionsText(ByRef psVersion As String)
        Const klSub As Integer = klModulID + 8 '500012008
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        ' Cleared first so a missing version resource yields an empty string.
        psVersion = String.Empty

        Dim sWort As String = String.Empty

        sWort = AppResources.ResourceManager.Default.GetString("KLAESWOR_KLAYER.CPP_1")
        If Not String.IsNullOrEmpty(sWort) Then
            psVersion = sWort.TrimEnd()
        End If

        csFehlerzeile = iMerkFehlerzeile
    End Sub

    Public Sub MassivText(ByRef psMassiv As String)
        Const klSub As Integer = klModulID + 10 '500012010
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        Dim sWort As String = String.Empty

        ' Unlike VersionsText, psMassiv keeps its incoming value when the resource is missing or
        ' empty.
        sWort = AppResources.ResourceManager.Default.GetString("AUSWTUNG.S0001_1")
        If Not String.IsNullOrEmpty(sWort) Then
            psMassiv = sWort.TrimEnd()
        End If

        csFehlerzeile = iMerkFehlerzeile

    End Sub

    Public Sub FremdTexte(ByVal psKey As String, ByRef psText As String)
        Const klSub As Integer = klModulID + 12 '500012012
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        ' The lookup result is handed back as is, without trimming or an empty check.
        psText = AppResources.ResourceManager.Default.GetString(psKey)

        csFehlerzeile = iMerkFehlerzeile
    End Sub

#End Region

End Module
