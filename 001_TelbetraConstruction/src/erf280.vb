Imports Telbetra.Construction.Types

''' <summary>
''' Dichtungen: die Dichtungsvariante (STDK_DichtungsVariante, Stammdatendienst) für jedes
''' Profil der Position.
''' </summary>
Public Module erf280
    Const klModul As Short = 6100
    Const klModulID As Integer = 6100000

    ''' <summary>
    ''' Dichtungsvariante des Profils piStdPtr (ohne eigene Dichtungsauswahl, also mit den
    ''' Standarddichtungen des Profils); 0 ohne Profil oder wenn nicht lieferbar.
    ''' </summary>
    Private Function EADI_Variante(ByVal piStdPtr As Short) As Short
        If piStdPtr <= 0 Then Return 0
        If piStdPtr < 10000 AndAlso (piStdPtr > UBound(SSKhpv) OrElse SSKhpv(piStdPtr).bIstProfilBgrp) Then Return 0
        Dim iStdPtr As Short = piStdPtr
        Dim iAusfNr As Short = 0
        Dim bNichtLieferbar As Boolean
        SSKz.iAktDiVar = 0
        Return STDK_DichtungsVariante(iStdPtr, iAusfNr, bNichtLieferbar)
    End Function

    ''' <summary>
    ''' Dichtungsvarianten der Blendrahmenteile, Pfosten/Riegel (beide Seiten), Flügelseiten und
    ''' Einleger des ersten Durchlaufs.
    ''' </summary>
    Public Sub EADI_Gesamt()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim i As Short
        For i = 1 To BS1z.bld
            If BS1bld(i).fz <> "F"c AndAlso BS1bld(i).stdptr < 1000 Then BS1bld(i).iPtrDV = EADI_Variante(BS1bld(i).stdptr)
        Next i
        For i = 1 To BS1z.PRS
            If BS1prs(i).kz <> "F"c AndAlso BS1prs(i).stdptr < 1000 Then
                Dim iDV As Short = EADI_Variante(BS1prs(i).stdptr)
                BS1prs(i).iPtrDV(1) = iDV
                BS1prs(i).iPtrDV(2) = iDV
            End If
        Next i
        For i = 1 To BS1fz.fseite
            If BS1felds(i).kz <> "F"c Then BS1felds(i).iPtrDV = EADI_Variante(BS1felds(i).stdptr)
        Next i
        For i = 1 To BS1fz.einlf
            Dim e As Short = BS1einlf(i)
            If e > 0 Then BS1einl(e).iPtrDV = EADI_Variante(BS1einl(e).stdptr)
        Next i

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Dichtungsvarianten der Glasleisten (beide Seiten; Glasleisten-Zeiger über 10000 wie in
    ''' STDK_DichtungsVariante).
    ''' </summary>
    Public Sub EADI_Glasleiste()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim i As Short
        Dim k As Short
        For i = 1 To CShort(UBound(BSglasleiste))
            For k = 1 To 2
                Dim iStd As Short = BSglasleiste(i).iStdPtr(k)
                If iStd > 0 AndAlso iStd < 10000 Then
                    BSglasleiste(i).iPtrDV(k) = EADI_Variante(CShort(10000 + iStd))
                Else
                    BSglasleiste(i).iPtrDV(k) = 0
                End If
            Next k
        Next i

        csFehlerzeile = lError
    End Sub

End Module
