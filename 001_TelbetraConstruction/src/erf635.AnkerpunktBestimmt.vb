' Resolves the coordinates of anchor points in the shared mtAnker array from the action geometry
' in mtAktion, and shifts an action's radius according to its seat code. Progress is kept as bit
' flags in iMassBestimmt. X_Gefunden sets bit 1 and Y_Gefunden sets bit 2. Given one known
' coordinate, MassWinkelOk intersects an axis-parallel guide line with a cutting action to get the
' other and sets both bits. Every routine saves Public50.csFehlerzeile, writes its own marker
' value and restores the saved value on each exit path.
Option Strict Off
Option Explicit On
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32
Partial Public Module erf635
	
	
	''' <summary>
	''' Tries the two slots of iSchnittMitAkt in order and skips entries of zero or less. A
	''' candidate point is adopted only if the intersection call returns 1 and the PruefePunkt check
	''' accepts it. If neither slot succeeds, the result is False and the anchor stays unchanged.
	''' </summary>
	Public Function SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk(ByVal piIdx As Short) As Boolean
		Dim iFehlerzeile As Integer = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6187017
		Dim iSchnittSchnitt As Short
		Dim iSchnittAkt As Short
		Dim exS As Single
		Dim eyS As Single
        Dim tOL As Types.echtkoord
		
        tOL = New Types.echtkoord
		
		SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk = False
		
		For iSchnittSchnitt = 0 To 1
			If mtAnker(piIdx).iSchnittMitAkt(iSchnittSchnitt) > 0 Then
				iSchnittAkt = mtAnker(piIdx).iSchnittMitAkt(iSchnittSchnitt)
				Const iSchnittLinie As Short = 0
				' The guide line is vertical only when iMassBestimmt is exactly 1; any other
				' value, including 2 or 0, gives a horizontal line. The value 100 only supplies a
				' second point to fix the direction. Example: with iMassBestimmt = 1 and ex = 250,
				' the line runs from (250,0) to (250,100). With iMassBestimmt = 2 and ey = 80, it
				' runs from (0,80) to (100,80).
				If mtAnker(piIdx).iMassBestimmt = 1 Then
					tOL.ax = mtAnker(piIdx).ex
					tOL.ay = 0
					tOL.ex = mtAnker(piIdx).ex
					tOL.ey = 100
				Else
					tOL.ax = 0
					tOL.ay = mtAnker(piIdx).ey
					tOL.ex = 100
					tOL.ey = mtAnker(piIdx).ey
				End If
				' Only the cutting action's segment between points 0 and 1 is intersected, so
				' further points of that action are never considered.
				If Schnittlinielinie(mtAktion(iSchnittAkt).ex(iSchnittLinie), mtAktion(iSchnittAkt).ey(iSchnittLinie), mtAktion(iSchnittAkt).ex(iSchnittLinie + 1), mtAktion(iSchnittAkt).ey(iSchnittLinie + 1), tOL.ax, tOL.ay, tOL.ex, tOL.ey, exS, eyS, False) = 1 Then 
					If SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk_PruefePunkt(piIdx, exS, eyS) = True Then 
                        mtAnker(piIdx).ex = exS
                        mtAnker(piIdx).ey = eyS
                        ' Value 3 sets both flag bits (1 = X known, 2 = Y known). The loop ends
                        ' here, so a second cutting action is not tried and cannot move the
                        ' point again.
                        mtAnker(piIdx).iMassBestimmt = 3
                        SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk = True
                        Exit For
                    End If
                End If
            End If
        Next iSchnittSchnitt

		Public50.csFehlerzeile = iFehlerzeile
	End Function
	
	''' <summary>
	''' Scans the two related actions in iBetAkt for the first one flagged vertical. It takes that
	''' action's ex at the same slot index. Example: with iBetAkt = (5, 7) and only action 7
	''' vertical, iBtPos is 1 and X comes from mtAktion(7).ex(1).
	''' </summary>
	Public Function SPR_B_Gebilde_AnkerpunktBestimmt_X_Gefunden(ByVal piIdx As Short) As Boolean
		Dim iFehlerzeile As Integer = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6187018
		Dim iBtAktOLX As Short
		Dim iBtPos As Short
		Dim i As Short
		
		SPR_B_Gebilde_AnkerpunktBestimmt_X_Gefunden = False
		
		iBtAktOLX = 0
		For i = 0 To 1
			If mtAktion(mtAnker(piIdx).iBetAkt(i)).bIstSenkrecht Then
				iBtAktOLX = mtAnker(piIdx).iBetAkt(i)
				iBtPos = i
                Exit For
            End If
        Next i

		' If no vertical action is found, iBtAktOLX stays 0. A found X of 0 or less also counts as
		' missing. In either case, X is copied from the first other anchor with an equal eRelX
		' whose bit 1 is set. The search covers anchors 1 to iAnzAnker.
		If iBtAktOLX > 0 AndAlso mtAktion(iBtAktOLX).ex(iBtPos) > 0 Then
            mtAnker(piIdx).ex = mtAktion(iBtAktOLX).ex(iBtPos)
            mtAnker(piIdx).iMassBestimmt = mtAnker(piIdx).iMassBestimmt Or 1
            SPR_B_Gebilde_AnkerpunktBestimmt_X_Gefunden = True
            Public50.csFehlerzeile = iFehlerzeile
		Else
			
			For i = 1 To mtGebilde(0).iAnzAnker
				If i <> piIdx Then 
					If mtAnker(i).eRelX = mtAnker(piIdx).eRelX Then 
                        If (mtAnker(i).iMassBestimmt And 1) > 0 Then
                            mtAnker(piIdx).ex = mtAnker(i).ex
                            mtAnker(piIdx).iMassBestimmt = mtAnker(piIdx).iMassBestimmt Or 1
                            SPR_B_Gebilde_AnkerpunktBestimmt_X_Gefunden = True
                            Exit For
                        End If
                    End If
                End If
            Next i
            Public50.csFehlerzeile = iFehlerzeile
		End If
	End Function
	
	''' <summary>
	''' Mirrors X_Gefunden for the Y coordinate, using the horizontal flag, ey, eRelY and bit 2.
	''' </summary>
	Public Function SPR_B_Gebilde_AnkerpunktBestimmt_Y_Gefunden(ByVal piIdx As Short) As Boolean
		Dim iFehlerzeile As Integer = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6187019
		Dim iBtAktOLY As Short
		Dim iBtPos As Short
		Dim i As Short
		
		SPR_B_Gebilde_AnkerpunktBestimmt_Y_Gefunden = False
		
		iBtAktOLY = 0
		For i = 0 To 1
			If mtAktion(mtAnker(piIdx).iBetAkt(i)).bIstWaagerecht Then
				iBtAktOLY = mtAnker(piIdx).iBetAkt(i)
				iBtPos = i
                Exit For
            End If
        Next i

		If iBtAktOLY > 0 AndAlso mtAktion(iBtAktOLY).ey(iBtPos) > 0 Then
            mtAnker(piIdx).ey = mtAktion(iBtAktOLY).ey(iBtPos)
            mtAnker(piIdx).iMassBestimmt = mtAnker(piIdx).iMassBestimmt Or 2
            SPR_B_Gebilde_AnkerpunktBestimmt_Y_Gefunden = True
            Public50.csFehlerzeile = iFehlerzeile
        Else
			
			For i = 1 To mtGebilde(0).iAnzAnker
				If i <> piIdx Then 
					If mtAnker(i).eRelY = mtAnker(piIdx).eRelY Then 
                        If (mtAnker(i).iMassBestimmt And 2) > 0 Then
                            mtAnker(piIdx).ey = mtAnker(i).ey
                            mtAnker(piIdx).iMassBestimmt = mtAnker(piIdx).iMassBestimmt Or 2
                            SPR_B_Gebilde_AnkerpunktBestimmt_Y_Gefunden = True
                            Exit For
                        End If
                    End If
                End If
            Next i
            Public50.csFehlerzeile = iFehlerzeile
		End If
	End Function
	
	''' <summary>
	''' Moves eRadius of action piIdx by half of breite(1). Fold seat codes also apply peFalzLO or
	''' peFalzRU. Seat 22 and any unlisted code leave the radius unchanged.
	''' </summary>
	Public Sub SPR_B_Gebilde_RadiusAusSitz(ByVal piIdx As Short, ByVal piSitz As Short, ByVal peFalzLO As Single, ByVal peFalzRU As Single)
		Dim iFehlerzeile As Integer = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6187020
		
		If mtAktion(piIdx).tEingabe.ezlage.stich = "L" Then 
            Select Case piSitz
                Case 22 'mitte
                Case 13, 101, 203 'links
                    ' Example: with radius 500 and breite(1) = 40, seat 13 gives 480 when stich is
                    ' "L". Any other stich value gives 520.
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                Case 31, 103, 201 'rechts
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                Case 45, 104, 205 'links + 1 Falz
                    ' Example: with radius 500, breite(1) = 40 and peFalzLO = 5, seat 45 gives 500
                    ' - 20 + 5 = 485.
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2 + peFalzLO
                Case 54, 105, 204 'rechts - 1 Falz
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2 - peFalzRU
            End Select
        Else
			' Every sign here is the reverse of the "L" branch. So seat 45 with the same numbers
			' gives 500 + 20 - 5 = 515.
			Select Case piSitz
                Case 13, 101, 203 'links
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                Case 31, 103, 201 'rechts
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                Case 45, 104, 205 'links + 1 Falz
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2 - peFalzLO
                Case 54, 105, 204 'rechts - 1 Falz
                    mtAktion(piIdx).eRadius = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2 + peFalzRU
                Case 22 'mitte
            End Select
        End If
		
		Public50.csFehlerzeile = iFehlerzeile
    End Sub
End Module
