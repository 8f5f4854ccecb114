' Reads tagged sections of a key/value record stream into the profile tables. Each routine pulls
' lines with Input_C until EOF_C or its own closing key, and splits each line into key and value
' with STDK_HoleDaten. Matching values are written into the current profile slot SSKdi(SSKz.iDi)
' or into a newly appended SSKdif entry. The caller must set SSKz.iDi to the slot being filled
' before calling the Allg, Masse and Verwendung routines. Every routine saves csFehlerzeile on
' entry, sets its own code, and restores the saved value on each exit path.
Imports Telbetra.Construction.Text

Partial Module erf110n

  ''' <summary>
  ''' Fills the current slot from the general section and returns piIdx as 0. If an earlier slot
  ''' already has the same Kbez, the routine frees the current slot and returns that earlier index
  ''' instead.
  ''' </summary>
  Sub STDK_Dichtprofil_Allg(ByRef piIdx As Short)

    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = 6023018

    Dim n As Short
    Dim sKey As String = [String].Empty
    Dim sDaten As String = [String].Empty
    Dim sValue As String = [String].Empty

    piIdx = 0

    While EOF_C() = False
      sDaten = Input_C()
      STDK_HoleDaten(sDaten, sKey, sValue)

      Select Case sKey
        Case "/Allg"
          Exit While
        Case "Aktiv"
          If sValue = "0" Then
            If xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then
              Continue While
            End If
          End If
        Case "Kbez"
          ' Searches only slots 1 to SSKz.iDi-1, which are the ones before the slot being filled.
          ' For example, with iDi 5 and a match at slot 2, iDi becomes 4, piIdx becomes 2, and the
          ' rest of the section is left unread.
          For n = 1 To SSKz.iDi - 1
            If SSKdi(n).sKbez = sValue Then
              SSKz.iDi = SSKz.iDi - 1
              piIdx = n
              csFehlerzeile = iFehlerzeile
              Exit Sub
            End If
          Next
          SSKdi(SSKz.iDi).sKbez = sValue
        Case "Bez"
          SSKdi(SSKz.iDi).sBez = sValue
        Case "Online"
          SSKdi(SSKz.iDi).sOnline = sValue
        Case "Kennung"
          SSKdi(SSKz.iDi).sKennung = sValue
        Case "TypNr"
          SSKdi(SSKz.iDi).iTypNr = StringTools.Val(sValue)
        Case "BestKode"
          SSKdi(SSKz.iDi).sBestellkode = sValue
        Case "EanKode"
          SSKdi(SSKz.iDi).sEankode = sValue
        Case "SkizzenNr"
          SSKdi(SSKz.iDi).sSkizze = sValue
        Case "OptiKalk"
          SSKdi(SSKz.iDi).iOptiKalk = StringTools.Val(sValue)
        Case "ProfGewKlasse"
          ' Takes the first weight class whose key equals the value. If none matches, iPtrGewKl
          ' keeps its previous value; the GoTo only skips the rest of the search.
          For n = 1 To SSAz.iGewicht
            If SSAgewicht(n).sKey = sValue Then
              SSKdi(SSKz.iDi).iPtrGewKl = n
              GoTo nex
            End If
          Next
nex:
        Case "Drucktext1"
          ' Drucktext1 and Drucktext2 go to array positions 0 and 1.
          SSKdi(SSKz.iDi).sDruckText(0) = sValue
        Case "Drucktext2"
          SSKdi(SSKz.iDi).sDruckText(1) = sValue
      End Select
    End While

    csFehlerzeile = iFehlerzeile
  End Sub

  ''' <summary>
  ''' Appends one SSKdif entry and links it to the end of the chain that starts at piPtr through
  ''' iPtrFormel. When piPtr is 0, the new index becomes the chain head and is returned through
  ''' piPtr.
  ''' </summary>
  Sub STDK_Dichtprofil_Formel(ByRef piPtr As Short)

    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = 6023020

    Dim n As Short
    Dim iFormelTMPPtr As Short
    Dim sKey As String = [String].Empty
    Dim sDaten As String = [String].Empty
    Dim sValue As String = [String].Empty
    Dim sEckKz As String = [String].Empty

    ' Walks to the chain's last entry. For example, a chain 3→7 with iDiFormel 9 grows to 10, and
    ' SSKdif(7).iPtrFormel is set to 10.
    n = piPtr
    While SSKdif(n).iPtrFormel <> 0
      n = SSKdif(n).iPtrFormel
    End While

    SSKz.iDiFormel += 1
    ReDim Preserve SSKdif(SSKz.iDiFormel)
    Utility.Initialize(SSKdif)
    If piPtr = 0 Then
      piPtr = SSKz.iDiFormel
    Else
      If n > 0 Then SSKdif(n).iPtrFormel = SSKz.iDiFormel
    End If

    While EOF_C() = False
      sDaten = Input_C()
      STDK_HoleDaten(sDaten, sKey, sValue)

      Select Case sKey
        Case "/Formel"
          Exit While
        Case "FormelNr"
          SSKdif(SSKz.iDiFormel).yFormelNr = StringTools.Val(sValue)
          ' yFormelNrVgl defaults to the formula number. A KzEckVb line overrides it with value+1
          ' (2 gives 3), but a later FormelNr or Formelwert line resets it again.
          SSKdif(SSKz.iDiFormel).yFormelNrVgl = SSKdif(SSKz.iDiFormel).yFormelNr
        Case "KzEckVb"
          SSKdif(SSKz.iDiFormel).yFormelNrVgl = StringTools.Val(sValue) + 1
        Case "Formelwert"
          ' Maps the text code to formula numbers 1 to 5, and any other text to 0. "UM" also marks
          ' the entry as running around.
          Select Case sValue
            Case "GS/GS" : SSKdif(SSKz.iDiFormel).yFormelNr = 1
            Case "SD/SZ" : SSKdif(SSKz.iDiFormel).yFormelNr = 2
            Case "SZ/SD" : SSKdif(SSKz.iDiFormel).yFormelNr = 3
            Case "SZ/SZ" : SSKdif(SSKz.iDiFormel).yFormelNr = 4
            Case "UM" : SSKdif(SSKz.iDiFormel).yFormelNr = 5 : SSKdif(SSKz.iDiFormel).bUmlaufend = True
            Case Else : SSKdif(SSKz.iDiFormel).yFormelNr = 0
          End Select
          SSKdif(SSKz.iDiFormel).yFormelNrVgl = SSKdif(SSKz.iDiFormel).yFormelNr
        Case "VerbindungW"
          ' Chooses index 1 or 2 for the later Korrwert, Aktiv and Verb lines. Until one of these
          ' keys has been read, that index is 0.
          iFormelTMPPtr = 1
        Case "VerbindungS"
          iFormelTMPPtr = 2
        Case "Korrwert"
          SSKdif(SSKz.iDiFormel).eDiff(iFormelTMPPtr) = StringTools.Val(sValue)
        Case "DichtEcke"
          ' Kept only for a later ZusatzProfil line, which reads it when it resolves iEckePtr.
          sEckKz = sValue
        Case "ZusatzProfil"
          With SSKdif(SSKz.iDiFormel)
            .iEckePtr = STDK_Zusatzprofil(sEckKz, False)
          End With
        Case "DiffW"
          SSKdif(SSKz.iDiFormel).eDiff(1) = StringTools.Val(sValue)
        Case "DiffS"
          SSKdif(SSKz.iDiFormel).eDiff(2) = StringTools.Val(sValue)
        Case "VerbW"
          SSKdif(SSKz.iDiFormel).sVerb(1) = sValue
        Case "VerbS"
          SSKdif(SSKz.iDiFormel).sVerb(2) = sValue
        Case "AktivW"
          ' The Aktiv flags can only be set to True here; a value other than "1" leaves them
          ' unchanged.
          If sValue = "1" Then SSKdif(SSKz.iDiFormel).bAktiv(1) = True
        Case "AktivS"
          If sValue = "1" Then SSKdif(SSKz.iDiFormel).bAktiv(2) = True
        Case "Aktiv"
          If sValue = "1" Then SSKdif(SSKz.iDiFormel).bAktiv(iFormelTMPPtr) = True
        Case "Umlaufend"
          If sValue = "1" Then SSKdif(SSKz.iDiFormel).bUmlaufend = True
        Case "Verb"
          SSKdif(SSKz.iDiFormel).sVerb(iFormelTMPPtr) = sValue
      End Select
    End While

    csFehlerzeile = iFehlerzeile
  End Sub

  ''' <summary>
  ''' Copies the numeric dimension values of the section into the current slot.
  ''' </summary>
  Sub STDK_Dichtprofil_Masse()

    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = 6023022

    Dim sKey As String = [String].Empty
    Dim sDaten As String = [String].Empty
    Dim sValue As String = [String].Empty

    While EOF_C() = False
      'Lesen von weiteren Sätzen
      sDaten = Input_C()
      STDK_HoleDaten(sDaten, sKey, sValue)

      Select Case sKey
        Case "/Masse"
          Exit While
        Case "Breite"
          SSKdi(SSKz.iDi).eBreite = StringTools.Val(sValue)
        Case "InnenBreite"
          SSKdi(SSKz.iDi).eBrI = StringTools.Val(sValue)
        Case "Dicke"
          SSKdi(SSKz.iDi).eDicke = StringTools.Val(sValue)
        Case "OffsetEinstDicht"
          SSKdi(SSKz.iDi).eOffsetEinstDicht = StringTools.Val(sValue)
        Case "Korrglas"
          SSKdi(SSKz.iDi).eKorrGlas = StringTools.Val(sValue)
        Case "TechAbw"
          SSKdi(SSKz.iDi).eTechAbw = StringTools.Val(sValue)
        Case "MechAbw"
          SSKdi(SSKz.iDi).eMechAbw = StringTools.Val(sValue)
        Case "Gewicht"
          SSKdi(SSKz.iDi).eKgLfm = StringTools.Val(sValue)
      End Select
    End While

    csFehlerzeile = iFehlerzeile
  End Sub
  ''' <summary>
  ''' Each system key sets one bit of yVerw regardless of its value: Bld 1, Flg 2, VbFlg 4, Fib 8.
  ''' For example, Bld plus Fib gives 9.
  ''' </summary>
  Sub STDK_Dichtprofil_Verwendung()

    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = 6023024

    Dim sKey As String = [String].Empty
    Dim sDaten As String = [String].Empty
    Dim sValue As String = [String].Empty

    While EOF_C() = False
      'Lesen von weiteren Sätzen
      sDaten = Input_C()
      STDK_HoleDaten(sDaten, sKey, sValue)
      Select Case sKey
        Case "BldSystem"
          ' OR keeps bits set earlier, so a repeated key has no further effect.
          SSKdi(SSKz.iDi).yVerw = SSKdi(SSKz.iDi).yVerw Or 1
        Case "FlgSystem"
          SSKdi(SSKz.iDi).yVerw = SSKdi(SSKz.iDi).yVerw Or 2
        Case "VbFlgSystem"
          SSKdi(SSKz.iDi).yVerw = SSKdi(SSKz.iDi).yVerw Or 4
        Case "FibSystem"
          SSKdi(SSKz.iDi).yVerw = SSKdi(SSKz.iDi).yVerw Or 8
        Case "FarbKz"
          SSKdi(SSKz.iDi).yFarbKz = StringTools.Val(sValue)
        Case "/Verwendung"
          Exit While
      End Select
    End While

    csFehlerzeile = iFehlerzeile
  End Sub


End Module
