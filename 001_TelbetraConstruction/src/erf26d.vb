Imports Telbetra.Construction.Types

''' <summary>
''' Blendrahmenfelder und Blendrahmeneinleger: für jedes Feld die Seiten der Feldumrandung
''' (BSurfelds) als Blendrahmenfeldseiten (BS1bldfelds, bei Holz-Alu auch BS2bldfelds), mit der
''' Zuordnung Feld/Urfeldseite -> Blendrahmenfeldseite (BS1bldfeldsteil) und dem Feldüberblick
''' BSbldfeld (Startseite der Kette je Feld).
''' </summary>
Public Module erf26d
    Const klModul As Short = 6096
    Const klModulID As Integer = 6096000

    ''' <summary>
    ''' Baut die Blendrahmenfeldseiten aller Felder neu auf: je Urfeldseite eine Seite mit Lage,
    ''' Typ, Kurs, Bogenzeiger, Einlegerkontur und -breite, verkettet wie die Urfeldseiten.
    ''' </summary>
    Public Sub MBUF_Bldeinleger()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        BSz.iBldfeld = 0
        ReDim BSbldfeld(1)
        Utility.Initialize(BSbldfeld)
        BS1fz.iBldfelds = 0
        BS1fz.iBldfeldsteil = 0
        ReDim BS1bldfelds(1)
        Utility.Initialize(BS1bldfelds)
        ReDim BS1bldfeldsteil(1)
        Utility.Initialize(BS1bldfeldsteil)

        Dim iFeld As Short
        For iFeld = 1 To BSz.feldueb
            Dim iStart As Short = BSfeldueb(iFeld).urptr
            If iStart <= 0 Then Continue For

            BSz.iBldfeld = BSz.iBldfeld + 1S
            ReDim Preserve BSbldfeld(BSz.iBldfeld)
            Utility.Initialize(BSbldfeld)
            BSbldfeld(BSz.iBldfeld).iFeldNr = iFeld

            Dim iErste As Short = BS1fz.iBldfelds + 1S
            Dim iU As Short = iStart
            Dim iAnz As Short = 0
            Do
                BS1fz.iBldfelds = BS1fz.iBldfelds + 1S
                ReDim Preserve BS1bldfelds(BS1fz.iBldfelds)
                Utility.Initialize(BS1bldfelds)
                MBBE_SeiteAusUrfeldseite(iFeld, iU, BS1bldfelds(BS1fz.iBldfelds))

                BS1fz.iBldfeldsteil = BS1fz.iBldfeldsteil + 1S
                ReDim Preserve BS1bldfeldsteil(BS1fz.iBldfeldsteil)
                Utility.Initialize(BS1bldfeldsteil)
                BS1bldfeldsteil(BS1fz.iBldfeldsteil).iFeldNr = iFeld
                BS1bldfeldsteil(BS1fz.iBldfeldsteil).iIdxBldSeite = BS1fz.iBldfelds
                BS1bldfeldsteil(BS1fz.iBldfeldsteil).iIdxUrfelds = iU

                iAnz = iAnz + 1S
                iU = BSurfelds(iU).wptr
            Loop Until iU = iStart OrElse iU <= 0 OrElse iAnz > BSz.urfseite

            ' Die Seiten eines Feldes bilden eine geschlossene Kette.
            Dim i As Short
            For i = iErste To BS1fz.iBldfelds
                BS1bldfelds(i).iWptr = If(i = BS1fz.iBldfelds, iErste, CShort(i + 1))
                BS1bldfelds(i).iZptr = If(i = iErste, BS1fz.iBldfelds, CShort(i - 1))
            Next i
            BSbldfeld(BSz.iBldfeld).iPtrSeite(1) = iErste
            BSbldfeld(BSz.iBldfeld).iAnz(1) = iAnz
        Next iFeld

        ' Holz-Alu: die Alu-Schale hat dieselben Blendrahmenfelder.
        If CSaftmerk.material.IsWoodAluminum Then
            BS2fz.iBldfelds = BS1fz.iBldfelds
            BS2fz.iBldfeldsteil = BS1fz.iBldfeldsteil
            ReDim BS2bldfelds(BS1fz.iBldfelds)
            ReDim BS2bldfeldsteil(BS1fz.iBldfeldsteil)
            Dim j As Short
            For j = 0 To BS1fz.iBldfelds
                BS2bldfelds(j) = BS1bldfelds(j).Clone()
            Next j
            For j = 0 To BS1fz.iBldfeldsteil
                BS2bldfeldsteil(j) = BS1bldfeldsteil(j).Clone()
            Next j
        Else
            ReDim BS2bldfelds(BS1fz.iBldfelds)
            Utility.Initialize(BS2bldfelds)
        End If

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Übernimmt die Urfeldseite piUrSeite des Feldes piFeld in die Blendrahmenfeldseite.
    ''' </summary>
    Private Sub MBBE_SeiteAusUrfeldseite(ByVal piFeld As Short, ByVal piUrSeite As Short, ByRef ptSeite As Tbldfeldseite)
        With BSurfelds(piUrSeite)
            ptSeite.iFeld = piFeld
            ptSeite.iErfFeld = piFeld
            ptSeite.iErfSeite = piUrSeite
            ptSeite.iSnr = .snr
            ptSeite.sTyp = .typ
            ptSeite.sKurs = .kurs
            ptSeite.iPtr = .ptr
            ptSeite.tInnen = .aussen.Clone()
            ptSeite.tEinlg = .tEinlg(1).Clone()
            ptSeite.iAnzEinl = .iAnzEinl(0)
            ptSeite.eEinlBr = .eEinlBr(0)
            ptSeite.eVschU = .eVschU
            ptSeite.sKz = ChrW(0)
        End With
    End Sub

    ''' <summary>
    ''' Blendrahmenfeldseite (Index in BS0bldfelds) zur Urfeldseite piUrSeite, bei piFeldNr &gt; 0
    ''' nur im Feld piFeldNr; 0, wenn es keine gibt.
    ''' </summary>
    Public Function MBBE_IdxBldfeldseite(ByVal piUrSeite As Short, ByRef BS0fz As Tfzaehler, ByRef BS0bldfeldsteil() As Tbldfeldseiteteil, ByVal piFeldNr As Short) As Short
        Dim i As Short
        For i = 1 To BS0fz.iBldfeldsteil
            If BS0bldfeldsteil(i).iIdxUrfelds = piUrSeite AndAlso (piFeldNr <= 0 OrElse BS0bldfeldsteil(i).iFeldNr = piFeldNr) Then
                Return BS0bldfeldsteil(i).iIdxBldSeite
            End If
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Urfeldseite des Feldes piFeldNr, die zur Blendrahmenfeldseite piBldSeite gehört; 0, wenn
    ''' es keine gibt.
    ''' </summary>
    Public Function MBBE_IdxUrfeldseite(ByVal piFeldNr As Short, ByVal piBldSeite As Short, ByRef BS0fz As Tfzaehler, ByRef BS0bldfeldsteil() As Tbldfeldseiteteil) As Short
        Dim i As Short
        For i = 1 To BS0fz.iBldfeldsteil
            If BS0bldfeldsteil(i).iIdxBldSeite = piBldSeite AndAlso BS0bldfeldsteil(i).iFeldNr = piFeldNr Then
                Return BS0bldfeldsteil(i).iIdxUrfelds
            End If
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Einlegerbreite an der Urfeldseite piUrSeite (0 ohne Einleger); pbMitVerschiebung zählt die
    ''' Verschiebung eVschU dazu. piFeldNr &gt; 0 beschränkt die Suche auf dieses Feld.
    ''' </summary>
    Public Function MBBE_EinlegerBreite(ByVal piWas As Short, ByVal piUrSeite As Short, ByRef BS0fz As Tfzaehler, ByRef BS0bldfelds() As Tbldfeldseite, _
                                        ByRef BS0bldfeldsteil() As Tbldfeldseiteteil, ByVal pbMitVerschiebung As Boolean, _
                                        ByVal piFeldNr As Short, ByVal piVon As Short, ByVal piBis As Short, ByVal pbNurErfasst As Boolean) As Single
        Dim iSeite As Short = MBBE_IdxBldfeldseite(piUrSeite, BS0fz, BS0bldfeldsteil, piFeldNr)
        If iSeite <= 0 OrElse BS0bldfelds(iSeite).iAnzEinl <= 0 Then Return 0
        Dim eBreite As Single = BS0bldfelds(iSeite).eEinlBr
        If pbMitVerschiebung Then eBreite = eBreite + BS0bldfelds(iSeite).eVschU
        Return eBreite
    End Function

    ''' <summary>
    ''' Oberster erfasster Einleger (Index in BS1einl) an der Urfeldseite piUrSeite im Feld
    ''' piFeldNr; 0 ohne Einleger.
    ''' </summary>
    Public Function MBBE_ObersterEinlegerKunst(ByVal piUrSeite As Short, ByVal piFeldNr As Short) As Short
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        MBBE_ObersterEinlegerKunst = 0
        Dim iSeite As Short = MBBE_IdxBldfeldseite(piUrSeite, BS1fz, BS1bldfeldsteil, piFeldNr)
        If iSeite > 0 AndAlso BS1bldfelds(iSeite).iAnzEinl > 0 Then
            Dim iSuch As Short = BS1fz.einlf + 1S
            ALLG_SetzeHoleSchalterBldeinleger(1, True)
            Dim iErg As Short = ALLG_EINL_ObersterEinleger(False, BS1bldfelds(iSeite).iErfFeld, BS1bldfelds(iSeite).iErfSeite, 0, iSuch, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
            ALLG_SetzeHoleSchalterBldeinleger(2, True)
            ' Einleger kommen als Index + 5000 zurück.
            If iErg > 5000 Then MBBE_ObersterEinlegerKunst = iErg - 5000S
        End If

        csFehlerzeile = lError
    End Function

    ''' <summary>
    ''' Urfeldseite des Feldes piFeldNr, an der ein Einleger liegt: die Seite des Zwischen-
    ''' blendrahmens piZwNr mit den Ecken psAnfEcke/psEndEcke, sonst (ohne pbNurExakt) die erste
    ''' Seite dieses Blendrahmens; 0, wenn es keine gibt.
    ''' </summary>
    Public Function MBBE_UrSeiteDesEinlegers(ByVal piFeldNr As Short, ByVal piZwNr As Short, ByVal psAnfEcke As String, ByVal psEndEcke As String, ByVal pbNurExakt As Boolean) As Short
        MBBE_UrSeiteDesEinlegers = 0
        If piFeldNr <= 0 OrElse piFeldNr > BSz.feldueb Then Exit Function

        Dim iStart As Short = BSfeldueb(piFeldNr).urptr
        If iStart <= 0 Then Exit Function
        Dim iU As Short = iStart
        Dim iZaehl As Short = 0
        Do
            If BSurfelds(iU).snr = piZwNr Then
                If Trim(BSurfelds(iU).anfecke.ToString) = Trim(psAnfEcke) AndAlso Trim(BSurfelds(iU).endecke.ToString) = Trim(psEndEcke) Then
                    Return iU
                End If
                If Not pbNurExakt AndAlso MBBE_UrSeiteDesEinlegers = 0 Then MBBE_UrSeiteDesEinlegers = iU
            End If
            iZaehl = iZaehl + 1S
            iU = BSurfelds(iU).wptr
        Loop Until iU = iStart OrElse iU <= 0 OrElse iZaehl > BSz.urfseite
    End Function

    ''' <summary>
    ''' Blendrahmeneinleger gesamt: beim Umstieg ("U"/"X") die Blendrahmenfelder neu aufbauen,
    ''' sonst die Einlegerangaben (Kontur, Breite, Anzahl, Verschiebung) der Seiten aus den
    ''' Urfeldseiten nachführen.
    ''' </summary>
    Public Sub MBBE_Gesamt(ByVal psEinstieg As String, ByVal piStd As Short, ByRef ptBldFlg() As Teinleger)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        If InStr(UCase(psEinstieg), "U") > 0 OrElse InStr(UCase(psEinstieg), "X") > 0 OrElse BS1fz.iBldfelds = 0 Then
            MBUF_Bldeinleger()
        Else
            Dim i As Short
            For i = 1 To BS1fz.iBldfeldsteil
                Dim iU As Short = BS1bldfeldsteil(i).iIdxUrfelds
                Dim iSt As Short = BS1bldfeldsteil(i).iIdxBldSeite
                If iU > 0 AndAlso iU <= BSz.urfseite AndAlso iSt > 0 Then
                    BS1bldfelds(iSt).tEinlg = BSurfelds(iU).tEinlg(1).Clone()
                    BS1bldfelds(iSt).iAnzEinl = BSurfelds(iU).iAnzEinl(0)
                    BS1bldfelds(iSt).eEinlBr = BSurfelds(iU).eEinlBr(0)
                    BS1bldfelds(iSt).eVschU = BSurfelds(iU).eVschU
                End If
            Next i
        End If

        csFehlerzeile = lError
    End Sub

End Module
