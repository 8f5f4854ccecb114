' Computes the rectangular extents of a circular arc and answers structural questions by scanning
' the module-level field, frame, joint and profile tables. Every routine with a body of its own
' copies the shared csFehlerzeile into a local on entry and stores its own marker number there
' while it runs. It writes the saved value back before each return, so the caller sees its own
' marker again. ALLG_MaxBogen builds a box from the circle, then narrows it by quadrant tables,
' while the two rectangle checks walk circular successor chains. ALLG_EckigRundFaehig draws on
' ALLG_ZwNrOben and ALLG_BldNrOben and the tables to give a yes/no answer plus a bit mask of
' reasons.
Imports System.Math
Imports Telbetra.Framework
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Types

Partial Public Module erfz27
    Private Const csRichtig As Boolean = True
    Private Const csFalsch As Boolean = False
    ''' <summary>
    ''' csNull is the Short zero used to reset pointer slots and as the not-found result of
    ''' ALLG_FeldAusEbeneRang.
    ''' </summary>
    Private Const csNull As Short = 0

    ''' <summary>
    ''' Writes the box into the four ByRef Singles, first as the full circle around (peMpx, peMpy)
    ''' with peRadius. Then, chosen by piKurs and the quadrants of start (peAX, peAy) and end (peEx,
    ''' peEy), some edges are replaced by endpoint coordinates. pbAbogen selects one of two
    ''' independent tables. Any piKurs outside 0..7, or any quadrant pair not listed, leaves the
    ''' full-circle box.
    ''' </summary>
    Public Sub ALLG_MaxBogen(ByVal pbPixel As Boolean, ByVal piKurs As Integer, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double,
                             ByVal peEy As Double, ByVal peMpx As Double, ByVal peMpy As Double, ByVal peRadius As Double, ByRef peLinks As Single,
                             ByRef peOben As Single, ByRef peRechts As Single, ByRef peUnten As Single, Optional ByVal pbAbogen As Boolean = False)

        ' liBogenSicher becomes True only when start and end differ in both x and y. Only the
        ' same-quadrant cases of the non-pbAbogen table read it. Example: start (5,1) and end
        ' (5,3) share x, so it stays False and those cases keep the full-circle box.
        Dim liBogenSicher As Boolean
        Dim leMinx, leMaxx As Double
        Dim leMiny, leMaxy As Double
        Dim liQuadrantVon, liQuadrantBis, liKor As Short
        ' Caller's marker is kept here and restored before the Sub ends.
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217020
        If peAX <> peEx And peAy <> peEy Then liBogenSicher = True

        ' liKor mirrors every y comparison and the vertical radius offsets. With pbPixel, peOben
        ' gets peMpy - peRadius and peUnten gets peMpy + peRadius, as for a y axis that grows
        ' downward.
        If pbPixel Then liKor = -1 Else liKor = 1
        ' Example: centre (10,20), radius 5, pbPixel False gives leMinx 5, leMaxx 15, leMaxy 25,
        ' leMiny 15. With pbPixel True, leMaxy becomes 15 and leMiny 25.
        leMinx = peMpx - peRadius
        leMaxy = peMpy + liKor * peRadius
        leMaxx = peMpx + peRadius
        leMiny = peMpy - liKor * peRadius

        ' Quadrant numbering: 1 is right-and-upper, 2 left-and-upper, 3 left-and-lower, 4
        ' everything else, where upper means liKor*y >= liKor*centre. Points on the vertical axis
        ' count as right and points on the horizontal axis count as upper. Example: centre (10,20)
        ' with start (15,20) gives quadrant 1.
        liQuadrantVon = 4
        If peAX >= peMpx And liKor * peAy >= liKor * peMpy Then
            liQuadrantVon = 1
        ElseIf peAX < peMpx And liKor * peAy >= liKor * peMpy Then
            liQuadrantVon = 2
        ElseIf peAX < peMpx And liKor * peAy < liKor * peMpy Then
            liQuadrantVon = 3
        End If

        ' The end point is classified by the same rules as the start point, so both quadrant
        ' numbers are comparable in the tables below.
        liQuadrantBis = 4
        If peEx >= peMpx And liKor * peEy >= liKor * peMpy Then
            liQuadrantBis = 1
        ElseIf peEx < peMpx And liKor * peEy >= liKor * peMpy Then
            liQuadrantBis = 2
        ElseIf peEx < peMpx And liKor * peEy < liKor * peMpy Then
            liQuadrantBis = 3
        End If

        ' These full-circle edges are the fallback result for every combination the tables below
        ' do not override.
        peLinks = CSng(leMinx)
        peRechts = CSng(leMaxx)
        peOben = CSng(leMaxy)
        peUnten = CSng(leMiny)

        ' The two tables can give different edges for the same piKurs and quadrants. For example,
        ' piKurs 1 from quadrant 4 to 1 sets three edges here, but only peRechts = peEx in the
        ' other branch.
        If pbAbogen Then
            Select Case piKurs
                Case 1
                    If liQuadrantVon = 4 And liQuadrantBis = 1 Then '1, es gibt keinen kleineren Punkt
                        ' Example: centre (0,0), radius 10, start (3,-9) in quadrant 4, end (3,9)
                        ' in quadrant 1. This gives peLinks 3, peOben 9, peUnten -9, and peRechts
                        ' stays 10.
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 2 Then '1
                        peLinks = CSng(peAX)
                    End If
                Case 2
                    If liQuadrantVon = 4 And liQuadrantBis = 1 Then 'G
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 1 Then
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 4 Then
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 4 Then
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peUnten = CSng(peAy)
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 2 Then '1
                        peLinks = CSng(peAX)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peOben = CSng(peEy)
                    End If
                Case 3
                    If liQuadrantVon = 3 And liQuadrantBis = 4 Then '1
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peOben = CSng(peEy)
                    End If
                Case 4
                    If liQuadrantVon = 2 And liQuadrantBis = 3 Then 'G
                        ' In this table the upper edge comes from the start y and the lower edge
                        ' from the end y, the reverse of the piKurs 1 and 2 cases above.
                        peOben = CSng(peAy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 3 Then
                        peOben = CSng(peAy)
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 4 Then
                        peOben = CSng(peAy)
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peOben = CSng(peAy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 4 Then
                        peOben = CSng(peAy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 4 Then
                        peOben = CSng(peAy)
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                    End If
                Case 5
                    If liQuadrantVon = 1 And liQuadrantBis = 4 Then '1 
                        peRechts = CSng(peAX)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 3 Then
                        peOben = CSng(peAy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    End If
                Case 6
                    If liQuadrantVon = 1 And liQuadrantBis = 2 Then 'G
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 3 Then
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 4 Then
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 2 Then
                        peOben = CSng(peAy)
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 3 Then
                        peOben = CSng(peAy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 3 Then
                        peUnten = CSng(peEy)
                    End If
                Case 7
                    If liQuadrantVon = 4 And liQuadrantBis = 3 Then '1 
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    End If
                Case 0
                    If liQuadrantVon = 4 And liQuadrantBis = 1 Then 'G
                        peOben = CSng(peAy)
                        peLinks = CSng(peAX)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 2 Then
                        peLinks = CSng(peAX)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 3 Then
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 2 Then
                        peLinks = CSng(peEx)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 1 Then
                        ' Both points in quadrant 1 give a box spanned by the endpoints alone.
                        ' Example: centre (0,0), radius 10, start (8,2), end (2,8) gives peLinks
                        ' 2, peRechts 8, peOben 8, peUnten 2.
                        peLinks = CSng(peEx)
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 2 Then '1
                        peLinks = CSng(peEx)
                    End If
            End Select
        Else
            ' Table used when pbAbogen is False. Its same-quadrant cases under piKurs 1, 3, 5 and
            ' 7 collapse the box to the endpoints only when liBogenSicher is True.
            Select Case piKurs
                Case 1
                    If liQuadrantVon = 3 And liQuadrantBis = 2 Then '1
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 1 Then
                        peRechts = CSng(peEx)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 2 Then
                        ' Example: centre (0,0), start (-5,3), end (-5,7) are both quadrant 2 but
                        ' share x, so liBogenSicher is False and the full-circle box from above
                        ' remains.
                        If liBogenSicher Then
                            peLinks = CSng(peAX)
                            peOben = CSng(peEy)
                            peRechts = CSng(peEx)
                            peUnten = CSng(peAy)
                        End If
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 3 Then
                        If liBogenSicher Then
                            peLinks = CSng(peEx)
                            peOben = CSng(peEy)
                            peRechts = CSng(peAX)
                            peUnten = CSng(peAy)
                        End If
                    End If
                Case 2
                    If liQuadrantVon = 2 And liQuadrantBis = 2 Then 'G
                        peLinks = CSng(peAX)
                        peOben = CSng(peEy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 2 Then
                        peOben = CSng(peEy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 1 Then
                        peRechts = CSng(peEx)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 4 Then
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 1 Then
                        peRechts = CSng(peEx)
                    End If
                Case 3
                    If liQuadrantVon = 2 And liQuadrantBis = 1 Then '1
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 4 Then
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 2 Then
                        If liBogenSicher Then
                            peLinks = CSng(peAX)
                            peOben = CSng(peEy)
                            peRechts = CSng(peEx)
                            peUnten = CSng(peAy)
                        End If
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 1 Then
                        If liBogenSicher Then
                            peLinks = CSng(peAX)
                            peOben = CSng(peAy)
                            peRechts = CSng(peEx)
                            peUnten = CSng(peEy)
                        End If
                    End If
                Case 4
                    If liQuadrantVon = 1 And liQuadrantBis = 1 Then 'G
                        peLinks = CSng(peAX)
                        peOben = CSng(peAy)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 1 Then
                        peLinks = CSng(peAX)
                        peRechts = CSng(peEx)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 4 Then
                        peLinks = CSng(peAX)
                        peOben = CSng(peAy)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 3 Then
                        peLinks = CSng(peAX)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 4 Then
                        peLinks = CSng(peAX)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 4 Then
                        peUnten = CSng(peEy)
                    End If
                Case 5
                    If liQuadrantVon = 1 And liQuadrantBis = 4 Then '1
                        peLinks = CSng(peAX)
                        peOben = CSng(peAy)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 3 Then
                        peLinks = CSng(peAX)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 1 Then
                        If liBogenSicher Then
                            peLinks = CSng(peAX)
                            peOben = CSng(peAy)
                            peRechts = CSng(peEx)
                            peUnten = CSng(peEy)
                        End If
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 4 Then
                        If liBogenSicher Then
                            peLinks = CSng(peEx)
                            peOben = CSng(peAy)
                            peRechts = CSng(peAX)
                            peUnten = CSng(peEy)
                        End If
                    End If
                Case 6
                    If liQuadrantVon = 1 And liQuadrantBis = 2 Then 'G
                        peOben = CSng(peAy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peAy)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 4 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peAy)
                        peUnten = CSng(peEy)
                    ElseIf liQuadrantVon = 2 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peAy)
                        peRechts = CSng(peAX)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 4 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peAy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peEy)
                    End If
                Case 7
                    If liQuadrantVon = 4 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peAy)
                        peRechts = CSng(peAX)
                    ElseIf liQuadrantVon = 1 And liQuadrantBis = 2 Then
                        peOben = CSng(peAy)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 3 Then
                        If liBogenSicher Then
                            peLinks = CSng(peEx)
                            peOben = CSng(peEy)
                            peRechts = CSng(peAX)
                            peUnten = CSng(peAy)
                        End If
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 4 Then
                        If liBogenSicher Then
                            peLinks = CSng(peEx)
                            peOben = CSng(peAy)
                            peRechts = CSng(peAX)
                            peUnten = CSng(peEy)
                        End If
                    End If
                Case 0
                    If liQuadrantVon = 1 And liQuadrantBis = 2 Then 'G
                        peOben = CSng(peEy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 1 Then
                        peRechts = CSng(peAX)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 2 Then
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 2 Then
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                    ElseIf liQuadrantVon = 3 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                        peUnten = CSng(peAy)
                    ElseIf liQuadrantVon = 4 And liQuadrantBis = 3 Then
                        peLinks = CSng(peEx)
                        peOben = CSng(peEy)
                        peRechts = CSng(peAX)
                    End If
            End Select
        End If

        ' Restores the caller's marker that was saved on entry.
        csFehlerzeile = liFehlerzeile

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True when the side ring of field piFeldNr has exactly four sides and each selected
    ''' type string is "l". The kurs values in walk order must also form a rotation of 1,3,5,7.
    ''' piBeding chooses the type column: 4 (default) typ, 2 sTypER, 1 sTypiER. Any other value
    ''' appends no type text, so the "llll" test fails and the result is False.
    ''' </summary>
    Public Function ALLG_Feld_Rechteck(ByRef piFeldNr As Short, Optional ByRef piBeding As Short = 4) As Boolean

        Dim liNr As Short
        Dim liEnde, liZaehler As Short
        Dim lsTypZkurs As String
        Dim lsKursZkurs As String
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217021

        lsTypZkurs = String.Empty
        lsKursZkurs = String.Empty
        ALLG_Feld_Rechteck = csFalsch


        ' The walk starts at the side stored in fptr(1) of the field's BSfeldueb entry. That same
        ' side is where the ring is expected to close.
        liEnde = BSfeldueb(piFeldNr).fptr(1)
        liNr = liEnde
        ' When the start side carries the piBeding bit in its kz character code, the start and the
        ' stop marker both move to the side Nachfolgerflg returns. The ring is then counted from
        ' there and still closes on its own start.
        If (Asc_C(BS1felds(liNr).kz) And piBeding) > 0 Then
            'die Kennung ist gesetzt
            liNr = Nachfolgerflg(liNr, piBeding, BS1felds, False)
            liEnde = liNr
        End If

        liZaehler = 0
        ' The loop body runs at least once and stops only when Nachfolgerflg returns liEnde again.
        ' Each side therefore adds one type string and one kurs string.
        Do
            liZaehler += 1
            Select Case piBeding
                Case 4
                    lsTypZkurs = lsTypZkurs & BS1felds(liNr).typ.ToString()
                Case 2
                    lsTypZkurs = lsTypZkurs & BS1felds(liNr).sTypER.ToString()
                Case 1
                    lsTypZkurs = lsTypZkurs & BS1felds(liNr).sTypiER.ToString()
            End Select
            lsKursZkurs = lsKursZkurs & BS1felds(liNr).kurs.ToString()

            liNr = Nachfolgerflg(liNr, piBeding, BS1felds, False)

        Loop Until liNr = liEnde

        ' InStr finds every four-character rotation of 1357, because "1357135" contains 1357,
        ' 3571, 5713 and 7135. Example: kurs 5,7,1,3 gives "5713", found at position 3, while
        ' "1375" gives 0 and the result stays False.
        If liZaehler = 4 And lsTypZkurs = "llll" And InStr("1357135", lsKursZkurs) > 0 Then ALLG_Feld_Rechteck = csRichtig

        csFehlerzeile = liFehlerzeile

        Exit Function

    End Function


    ''' <summary>
    ''' Searches the side ring of field piFeldNr in BS0felds, following wptr. It returns the index
    ''' of the first side whose resolved number equals piZwNr and whose anfecke and endecke equal
    ''' psAnfEcke and psEndEcke. Assigning csFalsch to the Short result gives 0, which stays the
    ''' result when nothing matches.
    ''' </summary>
    Public Function ALLG_FeldseiteDesEinlegers(ByVal piDurchlauf As Int32, ByVal piFeldNr As Int32, ByVal pbVerbund As Boolean, ByVal piZwNr As Int32,
                                               ByVal psAnfEcke As String, ByVal psEndEcke As String, ByRef BS0felds() As Tfeldseite) As Short

        Dim liNr, liEnde, liTempNr, liDurchlauf As Short
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217022

        ALLG_FeldseiteDesEinlegers = csFalsch

        ' Pass 2, or any call with pbVerbund set, reads the ring from fptr(2); all other calls use
        ' fptr(1).
        If piDurchlauf = 2 Or pbVerbund Then
            liDurchlauf = 2
        Else
            liDurchlauf = 1
        End If

        liEnde = BSfeldueb(piFeldNr).fptr(liDurchlauf)
        ' A zero pointer means the field has no ring in that slot, and the function returns 0
        ' without walking.
        If liEnde > 0 Then
            liNr = liEnde
            Do
                ' A BSurfelds number above 1000 is used directly. Otherwise it is mapped through
                ' BS1bld in pass 1, when xiProgramm is 1, or when bit 1 of CSaftmerk.aktion2 is
                ' set. It is also mapped through BS1bld when the number exceeds BS2bld's upper
                ' bound, so BS2bld is indexed only within its range. All remaining cases use
                ' BS2bld. Example: 1005 is used as is, while 12 with UBound(BS2bld) 10 goes
                ' through BS1bld(12).
                If BSurfelds(BS0felds(liNr).snr).snr > 1000 Then
                    liTempNr = BSurfelds(BS0felds(liNr).snr).snr
                ElseIf piDurchlauf = 1 OrElse xiProgramm = 1 OrElse (Asc_C(CSaftmerk.aktion2) And 1) > 0 Then
                    liTempNr = BS1bld(BSurfelds(BS0felds(liNr).snr).snr).snr
                ElseIf BSurfelds(BS0felds(liNr).snr).snr > UBound(BS2bld) Then
                    liTempNr = BS1bld(BSurfelds(BS0felds(liNr).snr).snr).snr
                Else
                    liTempNr = BS2bld(BSurfelds(BS0felds(liNr).snr).snr).snr
                End If

                ' All three conditions must hold, and the first side in walk order that meets them
                ' wins.
                If liTempNr = piZwNr And BS0felds(liNr).anfecke = psAnfEcke And BS0felds(liNr).endecke = psEndEcke Then
                    ALLG_FeldseiteDesEinlegers = liNr
                    csFehlerzeile = liFehlerzeile
                    Exit Function
                End If

                ' The ring must lead back to liEnde through wptr, because that is the only way the
                ' loop ends without a match.
                liNr = BS0felds(liNr).wptr
            Loop Until liNr = liEnde

        End If
        csFehlerzeile = liFehlerzeile

        Exit Function

    End Function

    ''' <summary>
    ''' Returns piFeldNr unchanged unless one of the entries 1..BS0fz.iBldfeldsteil in
    ''' BS0bldfeldsteil has iIdxUrfelds equal to piUrseite. Then the iFeld of the BS0bldfelds entry
    ''' named by that part's iIdxBldSeite is returned, and the first match wins. With a count of
    ''' zero the loop does not run.
    ''' </summary>
    Public Function ALLG_BldFeldAusFeld(ByRef piFeldNr As Short, ByRef piUrseite As Short, ByRef BS0fz As Tfzaehler, ByRef BS0bldfelds() As Tbldfeldseite,
                                        ByRef BS0bldfeldsteil() As Tbldfeldseiteteil) As Short

        Dim liNr As Short
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217024

        ALLG_BldFeldAusFeld = piFeldNr


        For liNr = 1 To BS0fz.iBldfeldsteil
            If BS0bldfeldsteil(liNr).iIdxUrfelds = piUrseite Then
                ALLG_BldFeldAusFeld = BS0bldfelds(BS0bldfeldsteil(liNr).iIdxBldSeite).iFeld

                Exit For

            End If
        Next

        csFehlerzeile = liFehlerzeile

        Exit Function

    End Function

    ''' <summary>
    ''' Applies the same four-sides test as ALLG_Feld_Rechteck to the ring of BS1bldfelds reached
    ''' from iPtrSeite(1), stepping with Nachfolgerbldfeld. It always reads the sTyp column. With
    ''' the default piBeding of 0 the bit test (x And 0) &gt; 0 is never true, so the walk always
    ''' starts at iPtrSeite(1).
    ''' </summary>
    Public Function ALLG_BldFeld_Rechteck(ByRef piFeldNr As Short, Optional ByRef piBeding As Short = 0) As Boolean

        Dim liNr As Short
        Dim liEnde, liZaehler As Short
        Dim lsTypZkurs As String
        Dim lsKursZkurs As String
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217025

        lsTypZkurs = String.Empty
        lsKursZkurs = String.Empty
        ALLG_BldFeld_Rechteck = csFalsch


        liEnde = BSbldfeld(piFeldNr).iPtrSeite(1)
        liNr = liEnde
        If (Asc_C(BS1bldfelds(liNr).sKz) And piBeding) > 0 Then
            'die Kennung ist gesetzt
            liNr = Nachfolgerbldfeld(liNr, piBeding, BS1bldfelds)
            liEnde = liNr
        End If

        liZaehler = 0
        Do
            liZaehler += 1
            lsTypZkurs = lsTypZkurs & BS1bldfelds(liNr).sTyp.ToString()
            lsKursZkurs = lsKursZkurs & BS1bldfelds(liNr).sKurs.ToString()

            liNr = Nachfolgerbldfeld(liNr, piBeding, BS1bldfelds)

        Loop Until liNr = liEnde

        ' The kurs rule is the same as above: exactly four sides, all typed "l", and kurs text
        ' that is a rotation of 1357.
        If liZaehler = 4 And lsTypZkurs = "llll" And InStr("1357135", lsKursZkurs) > 0 Then ALLG_BldFeld_Rechteck = csRichtig

        csFehlerzeile = liFehlerzeile

        Exit Function

    End Function

    ''' <summary>
    ''' Fills piIdx(1..piAnz) with the index of every BS1bld entry whose snr equals the number from
    ''' ALLG_ZwNrOben. It walks each of the BS1z.bldueb rings from its ptr through wptr until it is
    ''' back at that ptr. Index 0 of piIdx is never written. When nothing matches, piAnz is 0 and
    ''' the array is left as passed in.
    ''' </summary>
    Public Sub ALLG_BldNrOben(ByRef piAnz As Short, ByRef piIdx() As Short)

        Dim liNr, liAktNr As Short
        Dim liZaehler As Short
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217026

        liAktNr = ALLG_ZwNrOben()

        piAnz = 0
        For liZaehler = 1 To BS1z.bldueb
            liNr = BS1bldueb(liZaehler).ptr
            Do
                If BS1bld(liNr).snr = liAktNr Then
                    piAnz += 1
                    ' ReDim Preserve keeps earlier hits while growing the array by one slot per
                    ' hit, so after three hits piIdx has bounds 0..3.
                    ReDim Preserve piIdx(piAnz)
                    piIdx(piAnz) = liNr
                End If
                liNr = BS1bld(liNr).wptr
            Loop Until liNr = BS1bldueb(liZaehler).ptr
        Next liZaehler

        csFehlerzeile = liFehlerzeile

        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns False at once unless the material is wood and the license allows round window
    ''' shapes. psWo "B" checks the frame and psWo "F" checks the field sides. Any other psWo
    ''' returns True with piBitwert 0. With pbToolbarSetzen set, several blocking conditions only
    ''' set bits in piBitwert instead of returning False. Bit 1 is an insert at the top and bit 2 a
    ''' top profile. Bit 4 means an "F" flgs entry, bits 8 and 16 are upper joints, and bits 32 and
    ''' 64 are lower joints.
    ''' </summary>
    Public Function ALLG_EckigRundFaehig(ByVal psWo As String, Optional ByVal pbToolbarSetzen As Boolean = False, Optional ByRef piBitwert As Short = 0,
                                         Optional ByRef piNrEr As Short = -1) As Boolean

        Dim liPos As Short
        Dim liZaehler As Short
        Dim liIndex As Short
        Dim liZwNr As Short
        Dim liFeldNr As Short
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217028

        ALLG_EckigRundFaehig = csFalsch

        ' Both operands of Or are evaluated, and piBitwert keeps the caller's value when this
        ' early exit is taken.
        If Not CSaftmerk.material.IsWood Or Not LicenseData.Instance.WindowShapeRound Then
            csFehlerzeile = liFehlerzeile
            Exit Function
        End If

        piBitwert = 0

        If psWo = "B" Then
            'Rahmenkonstruktion
            If BS1z.zwbld <> 4 Or CSanzschr > 0 Or BSzsondprs > 0 Then
                csFehlerzeile = liFehlerzeile
                Exit Function
            End If

            For liZaehler = 1 To BS1z.zwbld
                ' Each frame part's typ and kurs text must occur in the list. Example: "l3" is
                ' found at position 4 and passes, while "b3" gives 0 and returns False.
                If InStr("l1,l3,l5,l7", BS1zwbld(liZaehler).typ.ToString() & BS1zwbld(liZaehler).kurs.ToString()) = 0 Then
                    csFehlerzeile = liFehlerzeile
                    Exit Function
                End If
            Next liZaehler

            liZwNr = ALLG_ZwNrOben()
            ' In xiProgramm 1 with pbToolbarSetzen set, this check returns False even in toolbar
            ' mode. It applies when a non-"F" bld entry on the top zwnr has a linked field whose
            ' BSfeldupd iNrER is above 0.
            If xiProgramm = 1 And pbToolbarSetzen Then
                'Falls oben eine Verbundzwischendecke steht, darf nicht eckig/eckig gerundet werden
                For liZaehler = 1 To BS1z.bld
                    If BS1bld(liZaehler).fz <> "F" And BS1bld(liZaehler).snr = liZwNr Then
                        If BS1AnlfIdxBld(liZaehler).iAnzFeld > 0 Then
                            For liIndex = 1 To BS1AnlfIdxBld(liZaehler).iAnzFeld
                                ' The linked fields of bld entry liZaehler occupy a contiguous
                                ' block of BS1AnlfBld. For example, iPtrDaten 7 with iAnzFeld 3
                                ' reads entries 7, 8 and 9.
                                liFeldNr = BS1AnlfBld(BS1AnlfIdxBld(liZaehler).iPtrDaten + liIndex - 1).iFeldNr
                                If BSfeldupd(liFeldNr).iNrER > 0 Then
                                    csFehlerzeile = liFehlerzeile
                                    Exit Function
                                End If
                            Next liIndex
                        End If
                    End If
                Next liZaehler
            End If

            For liZaehler = 1 To BS1fz.einlf
                ' Only inserts with a nonzero slot, kz other than "F" and bit 8 of kz clear are
                ' considered. Among them, one on the top zwnr either sets bit 1 and ends this
                ' scan, or makes the result False.
                If BS1einlf(liZaehler) > 0 AndAlso BS1einl(BS1einlf(liZaehler)).kz <> "F" AndAlso (Asc_C(BS1einl(BS1einlf(liZaehler)).kz) And 8) = 0 Then
                    If BS1einl(BS1einlf(liZaehler)).zwnr = liZwNr Then
                        If pbToolbarSetzen Then
                            piBitwert = piBitwert Or 1
                            Exit For
                        Else
                            csFehlerzeile = liFehlerzeile
                            Exit Function
                        End If
                    End If
                End If
            Next liZaehler

            For liZaehler = 1 To BS1z.PRS
                If BS1prs(liZaehler).eptr = liZwNr Then
                    ' A profile on the top zwnr with bit 4 of its kz set counts as blocking: it
                    ' sets bit 2 in toolbar mode, otherwise the result is False.
                    If (Asc_C(BS1prs(liZaehler).kz) And 4) > 0 Then
                        If pbToolbarSetzen Then
                            piBitwert = piBitwert Or 2
                            Exit For
                        Else
                            csFehlerzeile = liFehlerzeile
                            Exit Function
                        End If
                    Else
                        Dim Rahmen = New Datenausbldupdate
                        ' The slot is cleared before the search so that, if
                        ' Rahmenaenderungensuchen leaves it untouched, the test below reads 0 and
                        ' finds no change.
                        Rahmen.ptr(4) = csNull
                        Rahmenaenderungensuchen(Rahmen, 1, 16, -1, "P", liZaehler, " ", " ", 0,
                                                BS1z.rahmupd, BS1bldupd, False, False)
                        If Rahmen.ptr(4) > 0 AndAlso SSHeckvb(Rahmen.ptr(4)).typ = "7" Then
                            'die Decke hat sich geändert, und es muß jetzt untersucht werden, ob
                            'die beiden oberen Punkte noch auf einer Linie liegen.
                            If pbToolbarSetzen Then
                                piBitwert = piBitwert Or 2
                                Exit For
                            Else
                                csFehlerzeile = liFehlerzeile
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next liZaehler

            ' The corner-joint bits are computed only when ALLG_BldNrOben reports exactly one top
            ' entry; with zero or several entries no joint bits are set.
            If pbToolbarSetzen Then
                ' ALLG_BldNrOben receives this array ByRef and replaces it through ReDim Preserve,
                ' so after the call it holds liAnz + 1 slots.
                Dim aliBldNr(1) As Int16
                Dim liAnz As Int16

                ALLG_BldNrOben(liAnz, aliBldNr)
                If liAnz = 1 Then
                    For liZaehler = 1 To 2
                        If BS1bld(aliBldNr(1)).vbptr(liZaehler) > 0 Then
                            Dim liVbptr As Short

                            liVbptr = BS1averb(BS1bld(aliBldNr(1)).vbptr(liZaehler)).ptr
                            If liVbptr > 0 Then
                                ' With sStichEckigRund "1/2", only joint type "1" passes and any
                                ' other type sets bit 16. Otherwise types "1", "4" and "5" pass
                                ' and any other sets bit 8. Example: type "4" sets nothing here,
                                ' type "2" sets bit 8.
                                If gtAeIr.sStichEckigRund = "1/2" Then
                                    If SSHeckvb(liVbptr).typ <> "1" Then piBitwert = piBitwert Or 16
                                Else
                                    If InStr("145", SSHeckvb(liVbptr).typ.ToString()) = 0 Then piBitwert = piBitwert Or 8
                                End If
                            End If
                        End If
                    Next liZaehler
                End If
            End If

        ElseIf psWo = "F" Then
            ' For psWo "F" all work happens only in toolbar mode; without pbToolbarSetzen the
            ' function goes straight to True with piBitwert 0.
            If pbToolbarSetzen Then
                Dim aliBldNr(1) As Int16
                Dim liAnz As Int16

                ' The helper fills liAnz and the array with field numbers. Any of them whose first
                ' flgs entry has kz "F" sets bit 4, and the first hit ends that scan.
                EckigRundEingabeOk_ZutrFeldseiten(1, liAnz, aliBldNr, True, piNrEr)

                For liZaehler = 1 To liAnz
                    If BSfeldueb(aliBldNr(liZaehler)).fsys(1) > 0 Then
                        If SSHflgs(BSfeldueb(aliBldNr(liZaehler)).fsys(1)).kz = "F" Then
                            piBitwert = piBitwert Or 4
                            Exit For
                        End If
                    End If
                Next liZaehler

                ' Each helper call gets a fresh two-slot array instead of the one the previous
                ' call filled.
                aliBldNr = New Short(1) {}
                EckigRundEingabeOk_ZutrFeldseiten(1, liPos, aliBldNr, False, piNrEr)
                For liZaehler = 1 To liPos
                    'Oberes Einrück
                    For liIndex = 1 To 2
                        If BS1felds(aliBldNr(liZaehler)).vbptr(liIndex) > 0 Then
                            Dim liVbptr As Short

                            liVbptr = BS1averb(BS1felds(aliBldNr(liZaehler)).vbptr(liIndex)).ptr
                            If liVbptr > 0 Then
                                ' The outer ends of the run are vbptr(1) of the first side and
                                ' vbptr(2) of the last side. When BSflgER(piNrEr).sStich is "1/2",
                                ' these accept only joint type "1" (bit 16), while every inner
                                ' joint accepts "1", "4" or "5" (bit 8). Example: with liPos 3,
                                ' pairs (1,1) and (3,2) are outer and the other four are inner.
                                If ((liZaehler = 1 And liIndex = 1) Or (liZaehler = liPos And liIndex = 2)) And BSflgER(piNrEr).sStich = "1/2" Then
                                    If SSHfeckvb(liVbptr).typ <> "1" Then piBitwert = piBitwert Or 16
                                Else
                                    If InStr("145", SSHfeckvb(liVbptr).typ.ToString) = 0 Then piBitwert = piBitwert Or 8
                                End If
                            End If
                        End If
                    Next liIndex
                Next liZaehler

                aliBldNr = New Short(1) {}
                ' The second helper call uses 2 as its first argument and applies the same joint
                ' rules to those sides, reporting through bits 64 and 32 instead of 16 and 8.
                EckigRundEingabeOk_ZutrFeldseiten(2, liPos, aliBldNr, False, piNrEr)
                For liZaehler = 1 To liPos
                    'Unteres Einrück
                    For liIndex = 1 To 2
                        If BS1felds(aliBldNr(liZaehler)).vbptr(liIndex) > 0 Then
                            Dim liVbptr As Short

                            liVbptr = BS1averb(BS1felds(aliBldNr(liZaehler)).vbptr(liIndex)).ptr
                            If liVbptr > 0 Then
                                If ((liZaehler = 1 And liIndex = 1) Or (liZaehler = liPos And liIndex = 2)) And BSflgER(piNrEr).sStich = "1/2" Then
                                    If SSHfeckvb(liVbptr).typ <> "1" Then piBitwert = piBitwert Or 64
                                Else
                                    If InStr("145", SSHfeckvb(liVbptr).typ.ToString()) = 0 Then piBitwert = piBitwert Or 32
                                End If
                            End If
                        End If
                    Next liIndex
                Next liZaehler

            End If
        End If

        ' Reached whenever no early exit fired. In toolbar mode the caller reads piBitwert to see
        ' which conditions were found.
        ALLG_EckigRundFaehig = csRichtig

        csFehlerzeile = liFehlerzeile

        Exit Function

    End Function

    ''' <summary>
    ''' Converts both FixedString values to String and delegates, so both overloads share one
    ''' search.
    ''' </summary>
    Public Function ALLG_FeldAusEbeneRang(ByVal psEbene As FixedString, ByVal psRang As FixedString) As Int16
        Return ALLG_FeldAusEbeneRang(psEbene.ToString(), psRang.ToString())
    End Function

    ''' <summary>
    ''' Linear search over BSfeldueb entries 1..BSz.feldueb, comparing the joined ebene and rang
    ''' text of each entry with psEbene &amp; psRang. It returns the first matching index, or 0
    ''' (csNull) when none matches or the count is zero.
    ''' </summary>
    Public Function ALLG_FeldAusEbeneRang(ByVal psEbene As String, ByVal psRang As String) As Int16

        Dim liNr As Int16
        Dim liFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6217030

        ALLG_FeldAusEbeneRang = csNull

        For liNr = 1 To BSz.feldueb
            If BSfeldueb(liNr).ebene.ToString() & BSfeldueb(liNr).rang.ToString() = psEbene & psRang Then
                ALLG_FeldAusEbeneRang = liNr
                Exit For
            End If
        Next liNr

        csFehlerzeile = liFehlerzeile

    End Function

End Module
