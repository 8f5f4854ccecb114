' Reads glazing-bar field sides, bars and arcs from shared arrays, classifies bar variants by
' their type code, and finds where a new bar (neukoord) crosses the sides of a field.
' SPR_B_SchnittFeldseite picks the field and the sides to test and hands each side to
' SPR_B_SchnittFeldseite_FehlerSchnitt. That routine chooses a line or circle intersection from
' the two type letters, screens each hit and records it through
' SPR_B_SchnittFeldseite_FehlerBeiHinzu. Any error code travels back through a ByRef piFehler
' argument, and the first helper to report one stops the whole walk. Each routine saves
' csFehlerzeile, sets its own marker value and puts the saved value back before it returns.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Errors
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Public Module erf615
	
	Private Const klModul As Short = 6169
	Private Const klModulID As Integer = 6169000
	
	''' <summary>
	''' Fills the ByRef outputs for field side piIdx. The end point is the start point of the side
	''' that wptr points to, so the sides form a closed ring in which each side ends where its
	''' successor begins.
	''' </summary>
	Public Sub SPR_B_holefeldwerte(ByRef piIdx As Short, ByRef psTyp As String, ByRef psKurs As String, ByRef peAX1 As Single, ByRef peAY1 As Single, ByRef peEX1 As Single, ByRef peEY1 As Single, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peRadius As Single)
		Dim errhdlSave As Integer
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169002
		
		psTyp = CStr(BSsprfeldseite(piIdx).typ)
		psKurs = CStr(BSsprfeldseite(piIdx).kurs)
		peAX1 = BSsprfeldseite(piIdx).ax
		peAY1 = BSsprfeldseite(piIdx).ay
		Dim wptrsave As Short
		wptrsave = BSsprfeldseite(piIdx).wptr
		peEX1 = BSsprfeldseite(wptrsave).ax
		peEY1 = BSsprfeldseite(wptrsave).ay
		' Arc centre and radius are written only when the side points to a BSbogen entry. When ptr
		' is 0 these three outputs keep whatever the caller passed in, so callers must not read
		' them for straight sides.
		If BSsprfeldseite(piIdx).ptr > 0 Then
			peMpx = BSbogen(BSsprfeldseite(piIdx).ptr).mpx
			peMpy = BSbogen(BSsprfeldseite(piIdx).ptr).mpy
			peRadius = BSbogen(BSsprfeldseite(piIdx).ptr).radius
		End If
		
		csFehlerzeile = errhdlSave
	End Sub
	
	''' <summary>
	''' Returns edge piLage of bar piIdx. seiteLiRe holds the bar's two lateral edges, indexed 1 and
	''' 2 as in the overlap loops further down.
	''' </summary>
	Public Sub SPR_B_holesprossenwerte(ByRef piIdx As Short, ByRef piLage As Short, ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peRadius As Single)
		Dim errhdlSave As Integer
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169004
		
		peX1 = BSspr(piIdx).seiteLiRe(piLage).ax
		peY1 = BSspr(piIdx).seiteLiRe(piLage).ay
		peX2 = BSspr(piIdx).seiteLiRe(piLage).ex
		peY2 = BSspr(piIdx).seiteLiRe(piLage).ey
		' As in SPR_B_holefeldwerte, the arc outputs stay unchanged when this edge has no BSbogen
		' entry.
		If BSspr(piIdx).ptrbogen(piLage) > 0 Then
			peMpx = BSbogen(BSspr(piIdx).ptrbogen(piLage)).mpx
			peMpy = BSbogen(BSspr(piIdx).ptrbogen(piLage)).mpy
			peRadius = BSbogen(BSspr(piIdx).ptrbogen(piLage)).radius
		End If
		
		csFehlerzeile = errhdlSave
	End Sub
	
	''' <summary>
	''' True when the variant's type code is "1" or "2". Wood and wood-aluminium material reads
	''' SSHsprvar.typ; every other material reads SSKsprvar.sTyp, so piVarPtr must index the table
	''' that matches the current material.
	''' </summary>
	Public Function SPR_B_istglasteilend(ByRef piVarPtr As Short) As Boolean
		Dim errhdlSave As Integer
		Dim liWert As Boolean
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169006
		
		If CSaftmerk.material.IsWoodOrWoodAluminum Then

			If CStr(SSHsprvar(piVarPtr).typ) = "1" Or CStr(SSHsprvar(piVarPtr).typ) = "2" Then
				liWert = True
			End If
		Else
			If CStr(SSKsprvar(piVarPtr).sTyp) = "1" Or CStr(SSKsprvar(piVarPtr).sTyp) = "2" Then
				liWert = True
			End If
		End If
		
		csFehlerzeile = errhdlSave
		SPR_B_istglasteilend = liWert
	End Function
	
	''' <summary>
	''' Same material-dependent table choice as above, but matches only type code "5".
	''' </summary>
	Public Function SPR_AufgeklebtUndInnenliegend(ByVal piVarNr As Integer) As Boolean
		Dim errhdlSave As Integer
		Dim liWert As Boolean
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169008
		
		If CSaftmerk.material.IsWoodOrWoodAluminum Then

			If CStr(SSHsprvar(piVarNr).typ) = "5" Then
				liWert = True
			End If
		Else
			If CStr(SSKsprvar(piVarNr).sTyp) = "5" Then
				liWert = True
			End If
		End If
		
		csFehlerzeile = errhdlSave
		SPR_AufgeklebtUndInnenliegend = liWert
	End Function
	
	
	''' <summary>
	''' Same material-dependent table choice, matching only type code "6".
	''' </summary>
	Public Function SPR_InnenliegendeSprosse(ByVal piVarNr As Integer) As Boolean
		Dim errhdlSave As Integer
		Dim liWert As Boolean
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169010
		
		If CSaftmerk.material.IsWoodOrWoodAluminum Then

			If CStr(SSHsprvar(piVarNr).typ) = "6" Then
				liWert = True
			End If
		Else
			If CStr(SSKsprvar(piVarNr).sTyp) = "6" Then
				liWert = True
			End If
		End If
		
		csFehlerzeile = errhdlSave
		SPR_InnenliegendeSprosse = liWert
	End Function
	
	''' <summary>
	''' Scans the bars for the first one, skipping entries marked "F", whose feldnr starts with the
	''' same five characters as nr. Only that first match decides the result, and the loop stops
	''' there. The result is 4 when the bar's kz bit 32 and the field's kz bit 4 agree (both set or
	''' both clear). It is 0 when they differ or when no bar matches. For example, a bar kz with bit
	''' 32 set and a field kz without bit 4 gives 0.
	''' </summary>
	Public Function SPR_B_istsprossevorhanden(ByVal nr As String, ByVal feldnr As Integer) As Short
        Dim errhdlSave As Integer
        Dim i As Short

        errhdlSave = csFehlerzeile

        csFehlerzeile = 6169012

        SPR_B_istsprossevorhanden = 0

        For i = 1 To BSz.sprosse
            If CStr(BSspr(i).kz) <> "F" Then
                If Left(BSspr(i).feldnr.ToString, 5) = Left(nr, 5) Then
                    If (Asc_C(BSspr(i).kz) And 32) = 32 Then
                        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then
                            SPR_B_istsprossevorhanden = 4
                        End If
                    Else
                        If (Asc_C(BSsprfeld(feldnr).kz) And 4) <> 4 Then
                            SPR_B_istsprossevorhanden = 4
                        End If
                    End If
                    Exit For
                End If
            End If
        Next

        csFehlerzeile = errhdlSave

    End Function
	
	''' <summary>
	''' Matches only type code "1", so any variant this returns True for also makes
	''' SPR_B_istglasteilend return True.
	''' </summary>
	Public Function SPR_B_Massivsprosse(ByVal piPtrVar As Integer) As Boolean
		Dim errhdlSave As Integer
		Dim liWert As Boolean
		
		errhdlSave = csFehlerzeile
		
		csFehlerzeile = 6169014
		
		If CSaftmerk.material.IsWoodOrWoodAluminum Then
			If CStr(SSHsprvar(piPtrVar).typ) = "1" Then
				liWert = True
			End If
		Else
			If CStr(SSKsprvar(piPtrVar).sTyp) = "1" Then
				liWert = True
			End If
		End If
		
		csFehlerzeile = errhdlSave
		SPR_B_Massivsprosse = liWert
	End Function
	
	
	''' <summary>
	''' Collects the points where the new bar crosses field sides into ptSchnitte and returns 0. It
	''' returns 7 when there is no crossing and 9 when there is exactly one. When a helper reports
	''' an error, it returns that helper's error code instead, because the function's own return
	''' variable is passed as their ByRef piFehler.
	''' </summary>
	Public Function SPR_B_SchnittFeldseite(ByRef pbIstBogen As Boolean, ByRef pbAlleSeiten As Boolean, ByRef piSeite1 As Short, ByRef piSeite2 As Short, ByRef piIdxSeite As Short, ByRef piFeldNr As Short, ByRef ptNeuKoord As neukoord, ByRef ptSchnitte() As schnitte, ByRef piGlasTlg As Short, ByRef piAnzSchn As Short, ByRef piVariante As Short) As Short
		Dim errhdlSave As Integer
		Dim liFpos, liidx, i, k As Short
        Dim liSchrank As String = String.Empty

        errhdlSave = csFehlerzeile

		csFehlerzeile = 6169016

		i = piFeldNr

		' The flag is reset on every call. SPR_B_SchnittFeldseite_FehlerSchnitt reads it later to
		' accept line crossings that fall just beside a side.
		gbSprossenUeberlappungKombi = False
		i = piFeldNr
		' With overlapping enabled, the sides may be taken from a parent field instead of
		' piFeldNr. This happens when the field is not a combination and no bar to overlap lies in
		' the field itself.
		If gbSprossenUeberlappung Then
			If SPR_SprossenfeldKombiGebilde(piFeldNr) Then
				gbSprossenUeberlappungKombi = True
			ElseIf Not SPR_B_SprosseZumUeberlappenDa(ptNeuKoord) Then
				' k is the position of the first Chr(0) within the first five characters of uf.
				' Requiring k > 2 means at least two characters come before it, so the shortened
				' key is never empty.
				k = InStr(Left(BSsprfeld(piFeldNr).uf.ToString, 5), Chr(0))
				If k > 2 Then
					liSchrank = BSsprfeld(piFeldNr).uf.Value
					' Drops the last character before the terminator. For example, a key with
					' Chr(0) at position 4 is cut to its first two characters. That shortened key
					' names the parent field searched for below.
					Mid(liSchrank, k - 1, 1) = Chr(0)
                    If SPR_B_SprosseZumUeberlappenImOberfeld(liSchrank, ptNeuKoord) Then
                        For liidx = 1 To BSz.sprueb
                            If CStr(BSsprfeld(liidx).kz) <> "F" Then
                                If BSsprfeld(liidx).uf = CType(liSchrank, FixedString) Then
                                    ' From here on, i selects the parent field whose sides are
                                    ' walked; otherwise i stays piFeldNr.
                                    i = liidx
                                    Exit For
                                End If
                            End If
                        Next
                    End If

				End If
			End If
		End If

		SPR_B_SchnittFeldseite = 0

		' piAnzSchn counts distinct crossings and is shared by every side tested in this call.
		piAnzSchn = 0

        ' Walks the whole ring from fptr along wptr until it returns to the first side. This
        ' relies on the wptr links closing the ring.
        If pbAlleSeiten Then
            liFpos = BSsprfeld(i).fptr
            liidx = liFpos
            Do
                If SPR_B_SchnittFeldseite_FehlerSchnitt(pbIstBogen, liidx, piIdxSeite, piAnzSchn, ptSchnitte, ptNeuKoord, piGlasTlg, piVariante, SPR_B_SchnittFeldseite) Then
                    csFehlerzeile = errhdlSave
                    Exit Function
                End If
                liidx = BSsprfeldseite(liidx).wptr
            Loop Until liFpos = liidx
        Else
            liidx = piSeite1
            If SPR_B_SchnittFeldseite_FehlerSchnitt(pbIstBogen, liidx, piIdxSeite, piAnzSchn, ptSchnitte, ptNeuKoord, piGlasTlg, piVariante, SPR_B_SchnittFeldseite) Then
                csFehlerzeile = errhdlSave
                Exit Function
            End If
            ' A second side equal to the first is skipped, so the same side is not intersected
            ' twice.
            If piSeite2 <> piSeite1 Then
                liidx = piSeite2
                If SPR_B_SchnittFeldseite_FehlerSchnitt(pbIstBogen, liidx, piIdxSeite, piAnzSchn, ptSchnitte, ptNeuKoord, piGlasTlg, piVariante, SPR_B_SchnittFeldseite) Then
                    csFehlerzeile = errhdlSave
                    Exit Function
                End If
            End If
        End If
        ' Reached only when no helper reported an error; the codes depend only on the number of
        ' distinct crossings.
        If piAnzSchn = 0 Then
            SPR_B_SchnittFeldseite = 7
        ElseIf piAnzSchn = 1 Then
            SPR_B_SchnittFeldseite = 9
        End If


        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' Adds one crossing to ptSchnitte unless an equal point already exists, where equal means
    ''' within 0.1 in both x and y in slot piIdxSeite. It returns True with piFehler = 1 when the
    ''' new point would be the third crossing for a straight bar or the seventh for an arc. In that
    ''' case the count has already been raised but the point is not stored. For example, a straight
    ''' bar with two stored points plus one new distinct point gives count 3 and the error.
    ''' </summary>
    Public Function SPR_B_SchnittFeldseite_FehlerBeiHinzu(ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piIdxSeite As Short, ByRef piAnzSchn As Short, ByRef ptSchnitte() As schnitte, ByRef peXs As Single, ByRef peYs As Single, ByRef piFehler As Short) As Boolean
        Dim errhdlSave As Integer
        Dim liAnz As Short
        Dim liVorhanden As Boolean
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169018
        liVorhanden = False
        For liAnz = 1 To piAnzSchn
            If System.Math.Abs(ptSchnitte(liAnz).seite(piIdxSeite).xs - peXs) < 0.1 And System.Math.Abs(ptSchnitte(liAnz).seite(piIdxSeite).ys - peYs) < 0.1 Then
                liVorhanden = True
                Exit For
            End If
        Next
        If Not liVorhanden Then
            piAnzSchn += 1
            If (piAnzSchn = 3 And Not pbIstBogen) Or (piAnzSchn = 7 And pbIstBogen) Then
                SPR_B_SchnittFeldseite_FehlerBeiHinzu = True
                piFehler = 1
                csFehlerzeile = errhdlSave
                Exit Function
            End If
            ptSchnitte(piAnzSchn).seite(piIdxSeite).xs = peXs
            ptSchnitte(piAnzSchn).seite(piIdxSeite).ys = peYs
            ' vb keeps the side's urseite, so each stored point remembers which side, or which
            ' bar, produced it.
            ptSchnitte(piAnzSchn).seite(piIdxSeite).vb = BSsprfeldseite(piIdx).urseite
        End If
        SPR_B_SchnittFeldseite_FehlerBeiHinzu = False
        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' Screens up to two circle-intersection points. The first is always tried; the second is tried
    ''' only when piErg is 2. A point is accepted when pbKeinCheck is set or PunktinBogen returns
    ''' True for it. Each accepted point goes through the glass-dividing check and is then added.
    ''' The result starts as True and becomes False only at the end, so any early exit reports an
    ''' error that is already in piFehler.
    ''' </summary>
    Public Function SPR_B_SchnittFeldseite_FehlerCheckBogen(ByRef piErg As Short, ByRef pbKeinCheck As Boolean, ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piIdxSeite As Short, ByRef piAnzSchn As Short, ByRef ptSchnitte() As schnitte, ByRef psTyp As String, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peAX As Single, ByRef peAy As Single, ByRef peEx As Single, ByRef peEy As Single, ByRef peXS1 As Single, ByRef peYS1 As Single, ByRef peXS2 As Single, ByRef peYS2 As Single, ByRef piGlasTlg As Short, ByRef piVariante As Short, ByRef piFehler As Short) As Boolean
        Dim errhdlSave As Integer
        Dim liPunktX, liPunktY As Single
        Dim lbOK As Boolean
        Dim lsOB As String
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169020
        SPR_B_SchnittFeldseite_FehlerCheckBogen = True
        lbOK = False
        If pbKeinCheck Then
            lbOK = True
        Else
            lsOB = "O"
            If PunktinBogen(lsOB, psTyp, CDbl(peMpx), CDbl(peMpy), CDbl(peAX), CDbl(peAy), CDbl(peEx), CDbl(peEy), CDbl(peXS1), CDbl(peYS1)) Then
                lbOK = True
            End If
        End If
        If lbOK Then
            If SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                csFehlerzeile = errhdlSave
                Exit Function
            End If
            liPunktX = peXS1
            liPunktY = peYS1
            If SPR_B_SchnittFeldseite_FehlerBeiHinzu(pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, liPunktX, liPunktY, piFehler) Then
                csFehlerzeile = errhdlSave
                Exit Function
            End If
        End If
        If piErg = 2 Then
            lbOK = False
            If pbKeinCheck Then
                lbOK = True
            Else
                lsOB = "O"
                If PunktinBogen(lsOB, psTyp, CDbl(peMpx), CDbl(peMpy), CDbl(peAX), CDbl(peAy), CDbl(peEx), CDbl(peEy), CDbl(peXS2), CDbl(peYS2)) Then
                    lbOK = True
                End If
            End If
            If lbOK Then
                If SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                    csFehlerzeile = errhdlSave
                    Exit Function
                End If
                liPunktX = peXS2
                liPunktY = peYS2
                If SPR_B_SchnittFeldseite_FehlerBeiHinzu(pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, liPunktX, liPunktY, piFehler) Then
                    csFehlerzeile = errhdlSave
                    Exit Function
                End If
            End If
        End If

        SPR_B_SchnittFeldseite_FehlerCheckBogen = False
        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' A side whose urseite exceeds 5000 in magnitude was cut by a bar, and the bar index is that
    ''' magnitude minus 5000. For example, -5012 refers to bar 12. With a variant, the error comes
    ''' from SPR_NichtDurchAufDurch. Without one, it is 5 when the bar's kz bit 8 is clear and
    ''' piGlasTlg is 1. Sides not cut by a bar leave piFehler untouched.
    ''' </summary>
    Public Function SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(ByRef piIdx As Short, ByRef piGlasTlg As Short, ByRef piVariante As Short, ByRef piFehler As Short) As Boolean
        Dim errhdlSave As Integer, liSprNr As Short
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169022
        SPR_B_SchnittFeldseite_FehlerCheckGlasteilend = False
        If System.Math.Abs(BSsprfeldseite(piIdx).urseite) > 5000 Then
            liSprNr = System.Math.Abs(BSsprfeldseite(piIdx).urseite) - 5000
            If piVariante > 0 Then
                piFehler = SPR_NichtDurchAufDurch(liSprNr, piVariante)
            ElseIf (Asc_C(BSspr(liSprNr).kz) And 8) = 0 And piGlasTlg = 1 Then
                piFehler = 5
            End If
            ' The result is True whenever piFehler is positive at this point.
            If piFehler > 0 Then
                SPR_B_SchnittFeldseite_FehlerCheckGlasteilend = True
            End If
        End If
        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' Intersects the new bar with one field side. The side type letter and the bar type letter
    ''' together select the case: "l" means a straight line, and "i" or "a" means a circle given by
    ''' centre and radius. Accepted points go through the glass-dividing check and are then added.
    ''' True means stop, with piFehler already set.
    ''' </summary>
    Public Function SPR_B_SchnittFeldseite_FehlerSchnitt(ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piIdxSeite As Short, ByRef piAnzSchn As Short, ByRef ptSchnitte() As schnitte, ByRef ptNeuKoord As neukoord, ByRef piGlasTlg As Short, ByRef piVariante As Short, ByRef piFehler As Short) As Boolean
        Dim errhdlSave As Integer
        Dim liErg As Short
        Dim iy, iX, liPunktX, liPunktY, lMpX, lMpY, lAx, lAy, lEx, lEY, lRadius, lNAx, lNAy, lNEx, lNEy As Single
        Dim lbKeinCheck, lbOK As Boolean
        Dim lsTyp, lsKurs As String
        lsTyp = String.Empty : lsKurs = String.Empty

        errhdlSave = csFehlerzeile

        csFehlerzeile = 6169024

        SPR_B_SchnittFeldseite_FehlerSchnitt = True

        SPR_B_holefeldwerte(piIdx, lsTyp, lsKurs, lAx, lAy, lEx, lEY, lMpX, lMpY, lRadius)

        ' Type "k" sides are treated as "i" arcs for choosing the case. Kurs "9" also switches off
        ' the on-arc test. For every other type lbKeinCheck keeps its default of False.
        If lsTyp = "k" Then
            lsTyp = "i"
            lbKeinCheck = False
            If lsKurs = "9" Then lbKeinCheck = True
        End If
        Select Case lsTyp & ptNeuKoord.typ
            Case "ll"
                liErg = Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, lAx, lAy, lEx, lEY, iX, iy, False)
                ' Schnittlinielinie returns 1 when the lines cross. The point is kept if it lies
                ' on the side segment. In combination mode it is also kept when
                ' SPR_B_SchnittFeldseite_Zulaessig allows it at a neighbouring bar side.
                If liErg = 1 Then
                    lbOK = False
                    If PunktinStrecke(lAx, lAy, lEx, lEY, iX, iy, False, 0.0#, False) Then
                        lbOK = True
                    ElseIf gbSprossenUeberlappungKombi Then
                        If SPR_B_SchnittFeldseite_Zulaessig(piIdx, iX, iy, ptNeuKoord) Then
                            lbOK = True
                        End If
                    End If
                    If lbOK Then
                        If SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                            csFehlerzeile = errhdlSave
                            Exit Function
                        End If
                        If SPR_B_SchnittFeldseite_FehlerBeiHinzu(pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, iX, iy, piFehler) Then
                            csFehlerzeile = errhdlSave
                            Exit Function
                        End If
                    End If
                End If
            Case "il", "al"
                ' The side's raw type is read again, so a "k" side passes its own letter rather
                ' than the mapped "i" to PunktinBogen.
                lsTyp = CStr(BSsprfeldseite(piIdx).typ)
                ' Crosses the straight new bar with the side's circle. liErg is the number of
                ' points found, placed first in lNAx/lNAy and then in lNEx/lNEy.
                liErg = Schnittkreislinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, lMpX, lMpY, lRadius, lNAx, lNAy, lNEx, lNEy, 1.0#, 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01!)
                If liErg > 0 Then
                    If SPR_B_SchnittFeldseite_FehlerCheckBogen(liErg, lbKeinCheck, pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, lsTyp, lMpX, lMpY, lAx, lAy, lEx, lEY, lNAx, lNAy, lNEx, lNEy, piGlasTlg, piVariante, piFehler) Then
                        csFehlerzeile = errhdlSave
                        Exit Function
                    End If
                End If
            Case "li", "la"
                lsTyp = CStr(ptNeuKoord.typ)
                ' Crosses the straight side with the new bar's circle. Each of the up to two
                ' points is kept only if it lies on the side segment, and the arc extent of the
                ' new bar is not checked here.
                liErg = Schnittkreislinie(lAx, lAy, lEx, lEY, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, lNAx, lNAy, lNEx, lNEy, 1.0#, 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01!)
                If liErg > 0 Then
                    If PunktinStrecke(lAx, lAy, lEx, lEY, lNAx, lNAy, False, 0.0#, False) Then
                        If SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                            csFehlerzeile = errhdlSave
                            Exit Function
                        End If
                        liPunktX = lNAx
                        liPunktY = lNAy
                        If SPR_B_SchnittFeldseite_FehlerBeiHinzu(pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, liPunktX, liPunktY, piFehler) Then
                            csFehlerzeile = errhdlSave
                            Exit Function
                        End If
                    End If
                    If liErg = 2 Then
                        If PunktinStrecke(lAx, lAy, lEx, lEY, lNEx, lNEy, False, 0.0#, False) Then
                            If SPR_B_SchnittFeldseite_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                                csFehlerzeile = errhdlSave
                                Exit Function
                            End If
                            liPunktX = lNEx
                            liPunktY = lNEy
                            If SPR_B_SchnittFeldseite_FehlerBeiHinzu(pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, liPunktX, liPunktY, piFehler) Then
                                csFehlerzeile = errhdlSave
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Case "ii", "aa", "ia", "ai"
                lsTyp = CStr(BSsprfeldseite(piIdx).typ)
                ' Crosses the two circles with a tolerance of 0.5. The points are then screened
                ' against the side's arc by SPR_B_SchnittFeldseite_FehlerCheckBogen.
                liErg = Schnittkreiskreis(lMpX, lMpY, lRadius, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, lNAx, lNAy, lNEx, lNEy, 1.0#, False, 0.5!)
                If liErg > 0 Then
                    If SPR_B_SchnittFeldseite_FehlerCheckBogen(liErg, lbKeinCheck, pbIstBogen, piIdx, piIdxSeite, piAnzSchn, ptSchnitte, lsTyp, lMpX, lMpY, lAx, lAy, lEx, lEY, lNAx, lNAy, lNEx, lNEy, piGlasTlg, piVariante, piFehler) Then
                        csFehlerzeile = errhdlSave
                        Exit Function
                    End If
                End If
        End Select

        ' Type pairs with no matching case add nothing and count as success.
        SPR_B_SchnittFeldseite_FehlerSchnitt = False
        csFehlerzeile = errhdlSave
    End Function


    ''' <summary>
    ''' Walks the field's side ring and returns True at the first side cut by a bar whose kz bit 8
    ''' is clear. It returns False when no side comes from such a bar.
    ''' </summary>
    Public Function SPR_nichtglasteilend(ByRef piFeldNr As Short) As Boolean
        Dim errhdlSave As Integer
        Dim liPos, liIdx, liSprNr As Short
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169026
        SPR_nichtglasteilend = False
        liPos = BSsprfeld(piFeldNr).fptr
        liIdx = liPos
        Do
            If System.Math.Abs(BSsprfeldseite(liIdx).urseite) > 5000 Then
                liSprNr = System.Math.Abs(BSsprfeldseite(liIdx).urseite) - 5000
                If (Asc_C(BSspr(liSprNr).kz) And 8) = 0 Then
                    SPR_nichtglasteilend = True
                    Exit Do
                End If
            End If
            liIdx = BSsprfeldseite(liIdx).wptr
        Loop Until liPos = liIdx
        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' Decides whether a line crossing that missed side piIdx may still be kept. The test applies
    ''' to the following side (wptr) and the preceding side (VorgaengerSprfeldseite). The point
    ''' qualifies when it lies on that neighbour, the neighbour is straight and cut by a bar, and
    ''' the new bar does not cross that neighbour's line. Either neighbour can set True, and the
    ''' second check never resets it.
    ''' </summary>
    Public Function SPR_B_SchnittFeldseite_Zulaessig(ByVal piIdx As Short, ByVal peXs As Single, ByVal peYs As Single, ByRef ptNeuKoord As neukoord) As Boolean
        Dim errhdlSave As Integer
        Dim liSupIdx, liNext As Short
        Dim lAx, lAy, lEx, lEY, liNAx, liNAy, liNEx, liNEy As Single
        Dim lsTyp As String
        Dim lsKurs As String
        lsTyp = String.Empty
        lsKurs = String.Empty

        errhdlSave = csFehlerzeile

        csFehlerzeile = 6169030

        SPR_B_SchnittFeldseite_Zulaessig = False
        liSupIdx = BSsprfeldseite(piIdx).wptr
        ' Only the type and the end points are used here. The arc outputs, including liNEx in the
        ' radius slot, are scratch values.
        SPR_B_holefeldwerte(liSupIdx, lsTyp, lsKurs, lAx, lAy, lEx, lEY, liNAx, liNAy, liNEx)
        If PunktinStrecke(lAx, lAy, lEx, lEY, peXs, peYs, False, 0.0#, False) Then
            If lsTyp = "l" Then
                If System.Math.Abs(BSsprfeldseite(liSupIdx).urseite) > 5000 Then
                    If Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, lAx, lAy, lEx, lEY, liNEx, liNEy, False) <> 1 Then
                        SPR_B_SchnittFeldseite_Zulaessig = True
                    End If
                End If
            End If
        End If
        liNext = VorgaengerSprfeldseite(piIdx)
        SPR_B_holefeldwerte(liNext, lsTyp, lsKurs, lAx, lAy, lEx, lEY, liNAx, liNAy, liNEx)
        If PunktinStrecke(lAx, lAy, lEx, lEY, peXs, peYs, False, 0.0#, False) Then
            If lsTyp = "l" Then
                If System.Math.Abs(BSsprfeldseite(liNext).urseite) > 5000 Then
                    If Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, lAx, lAy, lEx, lEY, liNEx, liNEy, False) <> 1 Then
                        SPR_B_SchnittFeldseite_Zulaessig = True
                    End If
                End If
            End If
        End If
        csFehlerzeile = errhdlSave
    End Function
    ''' <summary>
    ''' Follows the zptr chain from the current input entry (CSaftmerk.uniint) until -1. For entries
    ''' with the same field and the same input type, it looks at every bar built from them. The
    ''' shortest distance from the new bar's start point to the point Lot returns for either bar
    ''' edge is tracked across all these bars.
    ''' </summary>
    Public Function SPR_B_SprosseZumUeberlappenDa(ByRef ptNeuKoord As neukoord) As Boolean
        Dim errhdlSave As Integer
        Dim liidx, liidx1, liZeiger As Short
        Dim ilx, ily, liHalbeBreite, liDist, liDist1 As Single
        SPR_B_SprosseZumUeberlappenDa = False
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169032
        liZeiger = CSaftmerk.uniint
        ' The threshold is half of the first width of the current entry. For example, a width of
        ' 20 gives 10, so a nearest edge distance of 8 finds an overlap and 12 does not.
        liHalbeBreite = BSsprbenutzer(liZeiger).daten.breite(1) / 2
        ' 100000 is a starting value larger than any expected distance, so the first real distance
        ' replaces it.
        liDist1 = 100000
        liidx = liZeiger
        Do While BSsprbenutzer(liidx).zptr <> -1
            liidx = BSsprbenutzer(liidx).zptr
            If BSsprbenutzer(liidx).feld = BSsprbenutzer(liZeiger).feld Then
                If BSsprbenutzer(liidx).daten.typeingabe = BSsprbenutzer(liZeiger).daten.typeingabe Then
                    For liidx1 = 1 To BSz.sprosse
                        If CStr(BSspr(liidx1).kz) <> "F" Then
                            If BSspr(liidx1).ptrben = liidx Then
                                For i As Short = 1 To 2 : With BSspr(liidx1).seiteLiRe(i)
                                        Call Lot(.ax, .ay, .ex, .ey, ptNeuKoord.ax, ptNeuKoord.ay, ilx, ily)
                                        liDist = AbstandAnachB(ilx, ily, ptNeuKoord.ax, ptNeuKoord.ay)
                                        If liDist < liDist1 Then liDist1 = liDist
                                    End With
                                Next
                                If liDist1 <= liHalbeBreite Then
                                    SPR_B_SprosseZumUeberlappenDa = True
                                    Exit Do
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Loop
        csFehlerzeile = errhdlSave
    End Function

    ''' <summary>
    ''' Same search as SPR_B_SprosseZumUeberlappenDa, with two differences. Entries must belong to
    ''' the field key psUf rather than the current entry's field, and their daten.kz must have bit 4
    ''' set.
    ''' </summary>
    Public Function SPR_B_SprosseZumUeberlappenImOberfeld(ByVal psUf As String, ByRef ptNeuKoord As neukoord) As Boolean
        Dim errhdlSave As Integer
        Dim liidx, liidx1, liZeiger As Short
        Dim ilx, ily, liHalbeBreite, liDist, liDist1 As Single
        SPR_B_SprosseZumUeberlappenImOberfeld = False
        errhdlSave = csFehlerzeile
        csFehlerzeile = 6169034
        liZeiger = CSaftmerk.uniint
        liHalbeBreite = BSsprbenutzer(liZeiger).daten.breite(1) / 2
        liDist1 = 100000
        liidx = liZeiger
        Do While BSsprbenutzer(liidx).zptr <> -1
            liidx = BSsprbenutzer(liidx).zptr
            If BSsprbenutzer(liidx).feld = CType(psUf, FixedString) Then
                If BSsprbenutzer(liidx).daten.typeingabe = BSsprbenutzer(liZeiger).daten.typeingabe Then
                    If (Asc_C(BSsprbenutzer(liidx).daten.kz) And 4) > 0 Then
                        For liidx1 = 1 To BSz.sprosse
                            If CStr(BSspr(liidx1).kz) <> "F" Then
                                If BSspr(liidx1).ptrben = liidx Then
                                    For i As Short = 1 To 2 : With BSspr(liidx1).seiteLiRe(i)
                                            Call Lot(.ax, .ay, .ex, .ey, ptNeuKoord.ax, ptNeuKoord.ay, ilx, ily)
                                            liDist = AbstandAnachB(ilx, ily, ptNeuKoord.ax, ptNeuKoord.ay)
                                            If liDist < liDist1 Then liDist1 = liDist
                                        End With
                                    Next
                                    If liDist1 <= liHalbeBreite Then
                                        SPR_B_SprosseZumUeberlappenImOberfeld = True
                                        Exit Do
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Loop
        csFehlerzeile = errhdlSave
    End Function

End Module
