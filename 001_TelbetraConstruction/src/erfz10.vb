' Finds the smallest or largest X or Y coordinate over a list of boundary elements made of
' straight lines and arcs. RahmenGrenzen seeds the limit and walks the list, sending lines to
' MinMaxvergleich and arcs to MinMaxvergleichbogen. Both helpers only ever tighten the shared
' ByRef grzwert. Each routine saves csFehlerzeile, sets its own code and restores the saved value
' on exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module erfz10
#Region "Konstanten"

    Private Const klModul As Short = 6200
    Private Const klModulID As Integer = 6200000

#End Region

    ''' <summary>
    ''' The selector is w &amp; ex, for example "X" and "&lt;" give "X&lt;". Any other combination
    ''' leaves grzwert unchanged. Both the start and the end point of the line are tested.
    ''' </summary>
    Public Sub MinMaxvergleich(ByVal koord As echtkoord, ByVal w As String, ByVal ex As String, ByRef grzwert As Single)
        Dim ALT_Err As Integer
        ALT_Err = csFehlerzeile
        csFehlerzeile = 6200002
        Select Case w & ex
            Case "X<"
                If koord.ex < grzwert Then grzwert = koord.ex
                If koord.ax < grzwert Then grzwert = koord.ax
            Case "X>"
                If koord.ex > grzwert Then grzwert = koord.ex
                If koord.ax > grzwert Then grzwert = koord.ax
            Case "Y<"
                If koord.ey < grzwert Then grzwert = koord.ey
                If koord.ay < grzwert Then grzwert = koord.ay
            Case "Y>"
                If koord.ey > grzwert Then grzwert = koord.ey
                If koord.ay > grzwert Then grzwert = koord.ay
        End Select
        csFehlerzeile = ALT_Err
    End Sub

    Public Sub MinMaxvergleichbogen(ByVal kurs As Integer, ByVal typ As String, ByVal so As echtkoord, ByRef mpx As Single, ByRef mpy As Single, ByRef radius As Single, ByVal w As String, ByVal ex As String, ByRef grzwert As Single)
        Dim ALT_Err As Integer
        ALT_Err = csFehlerzeile
        csFehlerzeile = 6200004
        Dim zkurs As Integer
        Dim xe As Single, ed As Single, zw As Single
        Dim ye As Single
        Dim c As New echtkoord
        ' nötige Variablen auf ein Bild....
        c = so.Clone
        zkurs = kurs
        If typ = "a" Then
            ' falls angebautes bild dann stimmt kurs + typenform nicht
            zkurs = CShort((zkurs + 4) Mod 8)
            Swap(c.ax, c.ex)
            Swap(c.ay, c.ey)
        End If
        ' nötige Variablen als Parameter angeben!
        ALLG_MaxBogen(False, zkurs, c.ax, c.ay, c.ex, c.ey, mpx, mpy, radius, xe, ye, zw, ed, False)
        ' und jetzt vergleichen
        Select Case w & ex
            ' Only the values that ALLG_MaxBogen writes back are compared here: xe and zw for X,
            ' and ed and ye for Y.
            Case "X<"
                If xe < grzwert Then grzwert = xe
                If zw < grzwert Then grzwert = zw
            Case "X>"
                If xe > grzwert Then grzwert = xe
                If zw > grzwert Then grzwert = zw
            Case "Y<"
                If ed < grzwert Then grzwert = ed
                If ye < grzwert Then grzwert = ye
            Case "Y>"
                If ed > grzwert Then grzwert = ed
                If ye > grzwert Then grzwert = ye
        End Select
        csFehlerzeile = ALT_Err
    End Sub

    Public Sub RahmenGrenzen(ByVal w As String, ByVal ex As String, ByRef grzwert As Single, ByVal anz As Integer, ByRef bergrz() As berechnungbildgrenzen)
        Dim ALT_Err As Integer
        Dim i As Integer
        Dim radius As Single
        ALT_Err = csFehlerzeile
        csFehlerzeile = 6200006
        ' The seed is the opposite extreme, so the first real coordinate replaces it. A result
        ' still at ±100000 means no element lay inside that range.
        Select Case w & ex
            Case "X<" ' vergleich mit links extra
                grzwert = 100000
            Case "X>"
                grzwert = -100000
            Case "Y<"
                grzwert = 100000
            Case "Y>"
                grzwert = -100000
        End Select
        ' bergrz is read from index 1 to anz, so index 0 is never used.
        For i = 1 To anz
            If bergrz(i).typ = "l" Then
                ' Gerade ( Linie oder Grenze) vergleichen
                MinMaxvergleich(bergrz(i).koord, w, ex, grzwert)
            Else
                ' A missing or out-of-range arc pointer ends the whole scan. grzwert keeps
                ' whatever was found before that entry.
                If bergrz(i).ptr = 0 Or bergrz(i).ptr > UBound(BSbogen) Then
                    csFehlerzeile = ALT_Err
                    Exit Sub
                End If
                ' Bogen Koordinaten berechnen und Vergleichen
                If bergrz(i).typ = "a" Then
                    radius = BSbogen(bergrz(i).ptr).radius + bergrz(i).abzug
                Else
                    radius = BSbogen(bergrz(i).ptr).radius - bergrz(i).abzug
                End If
                ' kurs is converted with Val, so a text that is not numeric gives course 0.
                MinMaxvergleichbogen(CShort(Val(bergrz(i).kurs)), bergrz(i).typ.ToString _
                                        , bergrz(i).koord, BSbogen(bergrz(i).ptr).mpx, _
                                        BSbogen(bergrz(i).ptr).mpy, radius, w, ex, grzwert)
            End If
        Next i
        csFehlerzeile = ALT_Err
    End Sub

End Module
