Imports Telbetra.Construction.Types

''' <summary>
''' Pfosten und Riegel aus dem System: die Verbindungen an den Pfostenenden bekommen die
''' Eckverbindung des Rahmensystems (wie die Blendrahmenecken in erf333.REV_BldausSystem),
''' gespeicherte Rahmenänderungen ("P") gehen vor.
''' </summary>
Public Module erf334
    Private Const klModul As Short = 6113
    Private Const klModulID As Integer = 6113000

    ''' <summary>
    ''' Setzt für jeden Pfosten und Riegel die Eckverbindung seiner innenliegenden Enden (BS0iverb)
    ''' aus dem Rahmensystem seines Blendrahmenüberblicks: Lage 10/11 für senkrechte Pfosten,
    ''' 12/13 für waagerechte Riegel (REV_holen); eine gespeicherte Änderung (ptr 1/2) ersetzt sie.
    ''' Außenliegende Enden (hz-Bits 3/12) behandelt REV_BldausSystem.
    ''' </summary>
    Public Sub REV_PFausSystem(ByRef piDurchlauf As Short,
                               ByRef BS0z As Tzaehler,
                               ByRef BS0prs() As Tprs,
                               ByRef BS0iverb() As Tiverbindung,
                               ByRef BS0averb() As Taverbindung,
                               ByRef BS0bldupd() As Trahmenupdate,
                               ByRef BS0bldueb() As Tbldueberblick)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim bHolz As Boolean = CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1
        Dim lage() As Short = {0, 3, 12}
        Dim p As Short
        Dim v As Short

        For p = 1 To BS0z.PRS
            If BS0prs(p).kz = "F"c Then Continue For

            Dim iBldUeb As Short = CShort(Asc_C(BS0prs(p).bldueb))
            If iBldUeb > 0 AndAlso iBldUeb <= BS0z.bldueb Then giIdxRsys = BS0bldueb(iBldUeb).iPtrSys

            Dim sRichtung As String = CType(Richtung(BS0prs(p).koord.ax, BS0prs(p).koord.ay, BS0prs(p).koord.ex, BS0prs(p).koord.ey, 0), String)
            Dim bSenkrecht As Boolean = InStr("37", sRichtung) > 0

            Dim rahmupd As New Datenausbldupdate
            Dim s As Short = 0
            Dim bInnen(2) As Boolean
            For v = 1 To 2
                bInnen(v) = BS0prs(p).vbptr(v) > 0 AndAlso (Asc_C(BS0prs(p).hz) And lage(v)) = 0
                If bInnen(v) Then
                    Dim iEckVbPtr As Short = 0
                    Dim iLage As Short = CShort(If(bSenkrecht, 9, 11) + v)
                    REV_holen(bHolz, iLage, iEckVbPtr)
                    If iEckVbPtr = 0 Then iEckVbPtr = BS0iverb(BS0prs(p).vbptr(v)).ptr
                    rahmupd.ptr(v) = iEckVbPtr
                    ' Bit 2 sucht ptr(1), Bit 4 ptr(2) der Rahmenänderung.
                    s = s + 2S * v
                End If
            Next v

            If s > 0 Then
                Call Rahmenaenderungensuchen(rahmupd, 1, s, -1, "P", p, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)
                For v = 1 To 2
                    If bInnen(v) Then BS0iverb(BS0prs(p).vbptr(v)).ptr = rahmupd.ptr(v)
                Next v
            End If
        Next p

        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
