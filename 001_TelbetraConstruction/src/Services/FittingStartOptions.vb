' Derives short start values from the rights, license and settings singletons: a permission bit
' mask, a sketch mode code, a clock-based four-letter code and the trimmed editor value. The
' functions share no state and need no call order.
Imports Telbetra.Framework
Imports Telbetra.Construction.Text

Namespace Services
Public NotInheritable Class FittingStartOptions
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sums flags into a decimal string: LabelListsWorkPreparation gives 1, Fitting 2 and EControl
    ''' 4, so label lists plus EControl gives 1 Or 4 = "5".
    ''' </summary>
    Public Shared Function GetModeB() As String
        Dim viAktModeB As Integer = 0

        If SingletonBase(Of UserRights, Lazy(Of UserRights)).Instance.LabelListsWorkPreparation Then viAktModeB = viAktModeB Or 1
        If SingletonBase(Of UserRights, Lazy(Of UserRights)).Instance.Fitting Then
            ' Fitting counts only for the default mandator, or when the upper-cased license
            ' configuration is not SINGLE2D.
            If SingletonBase(Of Framework.ApplicationServices.StartInfo, Lazy(Of Framework.ApplicationServices.StartInfo)).Instance.Mandator = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.DefaultMandant _
            OrElse UCase(SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.VersionConfiguration) <> "SINGLE2D" Then
                viAktModeB = viAktModeB Or 2
            End If
        End If
        If SingletonBase(Of UserRights, Lazy(Of UserRights)).Instance.EControl And SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.EControl Then viAktModeB = viAktModeB Or 4

        Return viAktModeB.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function GetModeC(ByVal sketches As Boolean) As String
        Dim lC As String = String.Empty

        If (sketches = True) Then
            If SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.CadSketches = True Then
                lC = "Cad"
            Else
                lC = "Skz"
            End If
        Else
            lC = "Sch"
        End If

        Return lC
    End Function

    Public Shared Function GetCode() As String
        Dim viF As Integer

        Dim ltDatum As System.DateTime = System.DateTime.Now
        ' The truncated factor lies in 1..47, so viF runs from 13546 to 636662; at 00:00 it is 24
        ' * 13546 = 325104.
        viF = CInt(Fix(Math.Cos(ltDatum.Minute * 0.5) * ltDatum.Hour + 24) * 13546)
        Dim vlZus As System.Text.StringBuilder = New System.Text.StringBuilder

        With vlZus
            Dim viZaehl As Integer = 1
            While viZaehl <= 4
                ' Appends four base-26 digits, least significant first, offset by Asc_C("A");
                ' 325104 yields 0, 24, 12, 18.
                .Append(StringTools.Chr(CInt(viF - Fix(viF / 26) * 26 + Asc_C("A"))))
                viF = CInt(Fix(viF / 26))
                viZaehl = viZaehl + 1
            End While
        End With

        Return vlZus.ToString
    End Function

    Public Shared Function GetUser() As String
        Return RTrim(Public50.CSaftmerk.bearbeiter.Value)
    End Function
End Class
End Namespace
