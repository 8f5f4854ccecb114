' Reads the definition blocks for additional profiles from the sequential input stream into the
' shared tables, and looks up short or long texts across several profile tables. Each reader loops
' over Input_C lines until EOF_C or its closing tag. STDK_HoleDaten splits each line into a key
' and a value, and the reader writes into the entry at SSKz.iZp, so the caller must set SSKz.iZp
' to the target slot before calling the Allg, Masse or Verwendung readers. Object assignments go
' into SSKzpOb as a chain linked through iPtrZus, which STDK_ZusatzprofileAusSystem later walks.
' Each routine saves csFehlerzeile, sets its own code and restores it on exit.
Imports System.Drawing
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop
Imports Telbetra.Construction.Gateways.Reporting
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Common.Data
Imports Telbetra.Construction.Gateways.Common
Imports Telbetra.Construction.Gateways.SmallHeader
Imports Telbetra.Framework.Licensing
Imports Telbetra.Construction.Gateways.Discount.Sections
Imports Telbetra.Construction.Text

Partial Public Module erf110n

#Region "Zusatzprofile"

  ''' <summary>
  ''' Reads the general section for the slot at SSKz.iZp. piIdx returns 0, or the index of an
  ''' earlier entry with the same short name. In that case the slot count drops by one and reading
  ''' stops at once, leaving the rest of the block unread by this routine.
  ''' </summary>
  Public Sub STDK_Zusatzprofil_Allg(ByRef piIdx As Int16)
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim ind As Int16
    Dim CSok As String = String.Empty
    Dim cster As String = String.Empty
    Dim sEingabe As String = String.Empty
    csFehlerzeile = 6023272 'erf110n.STDK_Zusatzprofil_Allg
    piIdx = 0
    Do Until EOF_C
      cster = Input_C
      STDK_HoleDaten(cster, CSok, sEingabe)
      Select Case CSok
        Case "Aktiv"
          If sEingabe = "0" Then
            If xiProgramm = 1 And ((Asc_C(CSaftmerk.gstatus) And 1) = 0) Then
            End If
          End If
        Case "Kbez"
          ' Only slots 1 to iZp-1 are compared, so the current slot is never matched against
          ' itself; for example, with iZp = 5 and slot 3 holding the same Kbez, iZp becomes 4 and
          ' piIdx becomes 3.
          For ind = 1 To SSKz.iZp - 1
            If SSKzp(ind).sKbez = sEingabe Then
              SSKz.iZp = SSKz.iZp - 1
              piIdx = ind
              csFehlerzeile = iFehlerzeileAlt
              Exit Sub
            End If
          Next ind
          ' The short name is stored only when no earlier slot matched.
          SSKzp(SSKz.iZp).sKbez = sEingabe
        Case "Bez"
          SSKzp(SSKz.iZp).sBez = sEingabe
        Case "Online"
          SSKzp(SSKz.iZp).sOnline = sEingabe
        Case "Kennung"
          SSKzp(SSKz.iZp).sKennung = sEingabe
        Case "TypNr"
          SSKzp(SSKz.iZp).iTypNr = StringTools.Val(sEingabe)
        Case "BestKode"
          SSKzp(SSKz.iZp).sBestellkode = sEingabe
        Case "EanKode"
          SSKzp(SSKz.iZp).sEankode = sEingabe
        Case "SkizzenNr"
          SSKzp(SSKz.iZp).sSkizze = sEingabe
        Case "Drucktext1"
          ' Drucktext1 and Drucktext2 map to indices 0 and 1.
          SSKzp(SSKz.iZp).sDruckText(0) = sEingabe
        Case "Drucktext2"
          SSKzp(SSKz.iZp).sDruckText(1) = sEingabe
        Case "ZusatzArtikel"
          ' Only the exact value "1" gives True; any other value, including an empty one, stores
          ' False.
          SSKzp(SSKz.iZp).bZusatzArtikel = sEingabe = "1"

        Case "OptiKalk"
          SSKzp(SSKz.iZp).iOptiKalk = StringTools.Val(sEingabe)
        Case "ProfGewKlasse"
          ' Turns the key into an index into SSAgewicht, from 1 to SSAz.iGewicht; if no key
          ' matches, iPtrGewKl keeps its previous value.
          For ind = 1 To SSAz.iGewicht
            If SSAgewicht(ind).sKey = sEingabe Then
              SSKzp(SSKz.iZp).iPtrGewKl = ind
              Exit For
            End If
          Next ind
        ' The closing tag ends the section; keys not listed are skipped without effect.
        Case "/Allg"
            Exit Do
        End Select
    Loop
    csFehlerzeile = iFehlerzeileAlt
  End Sub

  ''' <summary>
  ''' Reads the dimension section for the slot at SSKz.iZp until "/Masse", converting every value to
  ''' a number.
  ''' </summary>
  Public Sub STDK_Zusatzprofil_Masse()
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim CSok As String = String.Empty
    Dim cster As String = String.Empty
    Dim sEingabe As String = String.Empty
    csFehlerzeile = 6023274 'erf110n.STDK_Zusatzprofil_Masse
    Do Until EOF_C
      cster = Input_C
      STDK_HoleDaten(cster, CSok, sEingabe)
      Select Case CSok
        Case "Breite"
          SSKzp(SSKz.iZp).eBreite = StringTools.Val(sEingabe)
        Case "InnenBreite"
          SSKzp(SSKz.iZp).eBrI = StringTools.Val(sEingabe)

        Case "Dicke"
          SSKzp(SSKz.iZp).eDicke = StringTools.Val(sEingabe)
        Case "TechAbw"
          SSKzp(SSKz.iZp).eTechAbw = StringTools.Val(sEingabe)
        Case "MechAbw"
          SSKzp(SSKz.iZp).eMechAbw = StringTools.Val(sEingabe)

        Case "TechAbwBeschichtungI"
          SSKzp(SSKz.iZp).eTechMechAbw(0, 0) = StringTools.Val(sEingabe)
        Case "TechAbwEloxalI"
          SSKzp(SSKz.iZp).eTechMechAbw(0, 1) = StringTools.Val(sEingabe)
        Case "MechAbwBeschichtungI"
          SSKzp(SSKz.iZp).eTechMechAbw(0, 2) = StringTools.Val(sEingabe)

        Case "TechAbwBeschichtungA"
          SSKzp(SSKz.iZp).eTechMechAbw(1, 0) = StringTools.Val(sEingabe)
        Case "TechAbwEloxalA"
          SSKzp(SSKz.iZp).eTechMechAbw(1, 1) = StringTools.Val(sEingabe)
        Case "MechAbwBeschichtungA"
          SSKzp(SSKz.iZp).eTechMechAbw(1, 2) = StringTools.Val(sEingabe)

        Case "Gewicht"
          SSKzp(SSKz.iZp).eKgLfm = StringTools.Val(sEingabe)
        Case "/Masse"
          Exit Do
      End Select
    Loop
    csFehlerzeile = iFehlerzeileAlt
  End Sub

  ''' <summary>
  ''' Returns the short text when piWas is 1 and the long text for any other value, for the profile
  ''' at piStdPtr in the table chosen by psProfArt; an unlisted kind returns an empty string.
  ''' </summary>
  Public Function STDK_Zusatzprofil_Text(ByRef piWas As Int16, _
                                         ByVal psProfArt As String, _
                                         ByRef piStdPtr As Int16) As String
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim sText As String = String.Empty
    csFehlerzeile = 6023276 'erf110n.STDK_Zusatzprofil_Text
    If piWas = 1 Then '  'Kurztext
      Select Case psProfArt
        Case "H"
          ' For kind "H", piStdPtr indexes SSKhpv, whose iPtrHP then selects the SSKhp entry that
          ' holds the text.
          sText = SSKhp(SSKhpv(piStdPtr).iPtrHP).sKbez
        Case "G"
          sText = SSKgll(piStdPtr).sKbez
        Case "D"
          sText = SSKdi(piStdPtr).sKbez
        Case "V"
          sText = SSKvs(piStdPtr).sKbez
        Case "Z"
          sText = SSKzp(piStdPtr).sKbez
        Case "R"
          sText = SSArollprof(piStdPtr).sKbez
      End Select
    Else ' Langtext
      Select Case psProfArt
        Case "H"
          sText = SSKhp(SSKhpv(piStdPtr).iPtrHP).sBez
        Case "G"
          sText = SSKgll(piStdPtr).sBez
        Case "D"
          sText = SSKdi(piStdPtr).sBez
        Case "V"
          sText = SSKvs(piStdPtr).sBez
        Case "Z"
          sText = SSKzp(piStdPtr).sBez
        Case "R"
          sText = SSArollprof(piStdPtr).sBez
      End Select
    End If
    STDK_Zusatzprofil_Text = sText
    csFehlerzeile = iFehlerzeileAlt
  End Function

  ''' <summary>
  ''' Reads the usage section for the slot at SSKz.iZp until "/Verwendung".
  ''' </summary>
  Public Sub STDK_Zusatzprofil_Verwendung()
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim CSok As String = String.Empty
    Dim cster As String = String.Empty
    Dim sEingabe As String = String.Empty
    csFehlerzeile = 6023278 'erf110n.STDK_Zusatzprofil_Verwendung
    Do Until EOF_C
      cster = Input_C
      STDK_HoleDaten(cster, CSok, sEingabe)
      Select Case CSok
        Case "BldSystem"
          ' Each system key ORs its own bit into yVerw and ignores the value, so repeated keys
          ' change nothing and systems combine; for example, BldSystem and FibSystem give 1 Or 8 =
          ' 9.
          SSKzp(SSKz.iZp).yVerw = SSKzp(SSKz.iZp).yVerw Or CByte(1)
        Case "FlgSystem"
          SSKzp(SSKz.iZp).yVerw = SSKzp(SSKz.iZp).yVerw Or CByte(2)
        Case "VbFlgSystem"
          SSKzp(SSKz.iZp).yVerw = SSKzp(SSKz.iZp).yVerw Or CByte(4)
        Case "FibSystem"
          SSKzp(SSKz.iZp).yVerw = SSKzp(SSKz.iZp).yVerw Or CByte(8)
        Case "FarbKz"
          SSKzp(SSKz.iZp).yFarbKz = StringTools.Val(sEingabe)
        Case "MengenEinh"
          ' Only the value 1 selects unit 1; every other value gives 5.
          If StringTools.Val(sEingabe) = 1 Then
            SSKzp(SSKz.iZp).yEinheit = 1
          Else
            SSKzp(SSKz.iZp).yEinheit = 5

          End If
        Case "/Verwendung"
          Exit Do
      End Select
    Loop
    csFehlerzeile = iFehlerzeileAlt
  End Sub

  ''' <summary>
  ''' Copies the object additional profiles of a frame system (piWas = 1) or a sash system (any
  ''' other value) into ptZusatz at indices 1 to piAnzZusatz. When the system count is 0, the array
  ''' is not touched.
  ''' </summary>
  Public Sub STDK_ZusatzprofileAusSystem(ByRef piWas As Int16, _
                                         ByRef piSysPtr As Int16, _
                                         ByRef piAnzZusatz As Int16, _
                                         ByRef ptZusatz() As Types.Zusatzprofile)
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim ZuAnz As Int16
    Dim iZptr As Int16
    Dim ind As Int16
    csFehlerzeile = 6023280 'erf110n.STDK_ZusatzprofileAusSystem
    piAnzZusatz = 0
    If piWas = 1 Then ' Rahmen
      ZuAnz = SSKrsysv(piSysPtr).iZanz
      iZptr = SSKrsysv(piSysPtr).iZptr
    Else ' Flügel
      ZuAnz = SSKfsysv(piSysPtr).iZanz
      iZptr = SSKfsysv(piSysPtr).iZptr
    End If
    ' ZuAnz only decides whether to start; the number copied is the length of the chain, which
    ' ends when iPtrZus is 0.
    If ZuAnz > 0 Then
      ind = iZptr
      Do
        piAnzZusatz += 1
        ReDim Preserve ptZusatz(piAnzZusatz)
        Utility.Initialize(ptZusatz)
        ptZusatz(piAnzZusatz).iStdPtr = SSKzpOb(ind).iStdPtr
        ptZusatz(piAnzZusatz).sFormel = SSKzpOb(ind).sFormel
        ptZusatz(piAnzZusatz).sOnline = SSKzpOb(ind).sOnline
        ptZusatz(piAnzZusatz).sProfArt = SSKzpOb(ind).sProfArt
        ptZusatz(piAnzZusatz).yLage = SSKzpOb(ind).yLage
        ptZusatz(piAnzZusatz).yWinkel = SSKzpOb(ind).yWinkel
        ptZusatz(piAnzZusatz).sEigenKey = SSKzpOb(ind).sEigenKey
        ptZusatz(piAnzZusatz).iOperator = SSKzpOb(ind).iOperator
        ptZusatz(piAnzZusatz).iLieferArt = SSKzpOb(ind).iLieferArt
        ptZusatz(piAnzZusatz).sEigenWert = SSKzpOb(ind).sEigenWert
        ' Follows the link to the next entry; a value of 0 ends the loop.
        ind = SSKzpOb(ind).iPtrZus
      Loop Until ind = 0
    End If
    csFehlerzeile = iFehlerzeileAlt
  End Sub

  ''' <summary>
  ''' Reads "Zusatzzeile" entries until "/Zusatzprofile", appending one SSKzpOb slot per entry, and
  ''' returns the first new index in piPtr and the entry count in piAnz.
  ''' </summary>
  Public Sub STDK_ZusatzprofileZumObjekt(ByRef piPtr As Int16, _
                                         ByRef piAnz As Int16)
    Dim iFehlerzeileAlt As Integer = csFehlerzeile
    Dim CSok As String = String.Empty
    Dim cster As String = String.Empty
    Dim sEingabe As String = String.Empty
    Dim ZuPtr(1) As Int16
    Dim ind As Int16
    csFehlerzeile = 6023282 'erf110n.STDK_ZusatzprofileZumObjekt
    ' Entries are appended one after another, so the first one lands at the current count plus
    ' one.
    piPtr = SSKz.iZpObj + 1
    piAnz = 0
    Do Until EOF_C
      cster = Input_C
      STDK_HoleDaten(cster, CSok, sEingabe)
      Select Case CSok
        Case "Zusatzzeile"
          piAnz += 1
          SSKz.iZpObj += 1
          ' ZuPtr keeps the SSKzpOb index of each entry in read order, starting at 1.
          ReDim Preserve ZuPtr(piAnz)
          ZuPtr(piAnz) = SSKz.iZpObj
          ReDim Preserve SSKzpOb(SSKz.iZpObj)
          Utility.Initialize(SSKzpOb)
          STDK_ZusatzprofileZumObjekt_Zusatzzeile()
        Case "/Zusatzprofile"
          Exit Do
      End Select
    Loop
    ' With no entries, piPtr becomes 0, which marks an empty chain.
    If piAnz = 0 Then
      piPtr = 0
    Else
      ' Links each entry to the next one; for example, entries at 7, 8 and 9 give 7→8 and 8→9, and
      ' the last entry keeps the iPtrZus it had after its slot was created.
      For ind = 1 To piAnz - 1
        SSKzpOb(ZuPtr(ind)).iPtrZus = ZuPtr(ind + 1)
      Next ind
    End If
    csFehlerzeile = iFehlerzeileAlt
  End Sub

#End Region 'Zusatzprofile end

End Module
