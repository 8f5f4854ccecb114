Imports Telbetra.Framework

Namespace Types
  ''' <summary>
  ''' Counter and flag record made only of Short properties. It has no byte form. Every value is 0
  ''' until it is set.
  ''' </summary>
  Public NotInheritable Class Tzaehler
    Implements ISimpleCloneable(Of Tzaehler)

    ' <summary>
    ' Summe aller Verbinder im Programm
    ' </summary>
    Public Property iverb() As Short

    ' <summary>
    ' Anzahl automatischer Verbinder
    ' </summary>
    Public Property averb() As Short

    ' <summary>
    ' Anzahl automatischer Kopfverbinder
    ' </summary>
    Public Property akverb() As Short

    ' <summary>
    ' Anzahl zusätzlicher Verbinder
    ' </summary>
    Public Property zverb() As Short

    ' <summary>
    ' Anzahl zusätzlicher Kopfverbinder
    ' </summary>
    Public Property zkverb() As Short

    ' <summary>
    ' Anzahl zuweisbarer Verbinder
    ' </summary>
    Public Property zwbld() As Short

    ' <summary>
    ' Update in Elementen bei Verbnderänderung
    ' </summary>
    Public Property iElemUpd() As Short

    ' <summary>
    ' Update von Profilen in Rahmen bei Profiländerung
    ' </summary>
    Public Property rahmupd() As Short

    ' <summary>
    ' Update von Profilen in Pfosten bei Profiländerung
    ' </summary>
    Public Property pfupd() As Short

    ' <summary>
    ' Flag BLDUEB in profil.dat
    ' </summary>
    Public Property bldueb() As Short

    ' <summary>
    ' Flag BLD, bildbares Profil in profil.dat
    ' </summary>
    Public Property bld() As Short

    ' <summary>
    ' Flag PMBLD für Profilmaßeingabe in profil.dat
    ' </summary>
    Public Property pmbld() As Short

    ' <summary>
    ' Flag PMFF
    ' </summary>
    Public Property pmff() As Short

    ' <summary>
    ' Flag PLBLD in profil dat
    ' </summary>
    Public Property plbld() As Short

    ' <summary>
    ' Flag BNBLD (Blendrahmenbild) in profil.dat
    ' </summary>
    Public Property bnbld() As Short

    ' <summary>
    ' Anzahl PLU-Positionen im aktuellen Einsatz
    ' </summary>
    Public Property zwnb() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter aufdf
    ' </summary>
    Public Property aufdf() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter aufd
    ' </summary>
    Public Property AUFD() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter aufdgehr
    ' </summary>
    Public Property aufdgehr() As Short

    ' <summary>
    ' Zählt die gehrungsbedingten automatischen Zusatzverbinder
    ' </summary>
    Public Property iAufdZus() As Short

    ' <summary>
    ' Zählt die kpmaufd-bedingten automatischen Zusatzverbinder                    0=keine gefunden
    ' </summary>
    Public Property iKpmAufd() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter pfu
    ' </summary>
    Public Property pfu() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter pft
    ' </summary>
    Public Property pft() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter pfd
    ' </summary>
    Public Property pfd() As Short

    ' <summary>
    ' Wert entspricht Wert im Schalter prs
    ' </summary>
    Public Property PRS() As Short

    ' <summary>
    ' Wert im Schalter bzprof
    ' </summary>
    Public Property bzprof() As Short

    ' <summary>
    ' Anzahl des automatischen zugewiesenen Anlegeflügels für Blendrahmen
    ' </summary>
    Public Property iAnzAnlfBld() As Short

    ' <summary>
    ' Anzahl des automatischen zugewiesenen Anlegeflügels für Pfosten
    ' </summary>
    Public Property iAnzAnlfPf() As Short

    ' <summary>
    ' Index zpprofil, da index blendrahmenzeiger immer nach pfostenzeiger
    ' </summary>
    Public Property iZpProf() As Short

    ' <summary>
    ' Index der zusatzinfo.bld für blendrahmenzeiger Wert 0=kein blendrahmenzeiger
    ' </summary>
    Public Property iZpIdx() As Short

    ' <summary>
    ' Wert>0 Anzahl Flügel ohne aufgelegte Verbinder
    ' </summary>
    Public Property iOhneAV() As Short

    ''' <summary>
    ''' Returns an independent copy. Every member is a Short value, so copying each property is
    ''' enough and the original and the copy share nothing.
    ''' </summary>
    Public Function Clone() As Tzaehler Implements ISimpleCloneable(Of Tzaehler).Clone
      ' Every property must appear in this initializer. A property added to the class but missing
      ' here comes back as 0 in the copy, and no error is raised.
      Return New Tzaehler() With {.iverb = iverb, _
                                  .averb = averb, _
                                  .akverb = akverb, _
                                  .zverb = zverb, _
                                  .zkverb = zkverb, _
                                  .zwbld = zwbld, _
                                  .iElemUpd = iElemUpd, _
                                  .rahmupd = rahmupd, _
                                  .pfupd = pfupd, _
                                  .bldueb = bldueb, _
                                  .bld = bld, _
                                  .pmbld = pmbld, _
                                  .pmff = pmff, _
                                  .plbld = plbld, _
                                  .bnbld = bnbld, _
                                  .zwnb = zwnb, _
                                  .aufdf = aufdf, _
                                  .AUFD = AUFD, _
                                  .aufdgehr = aufdgehr, _
                                  .iAufdZus = iAufdZus, _
                                  .iKpmAufd = iKpmAufd, _
                                  .pfu = pfu, _
                                  .pft = pft, _
                                  .pfd = pfd, _
                                  .PRS = PRS, _
                                  .bzprof = bzprof, _
                                  .iAnzAnlfBld = iAnzAnlfBld, _
                                  .iAnzAnlfPf = iAnzAnlfPf, _
                                  .iZpProf = iZpProf, _
                                  .iZpIdx = iZpIdx, _
                                  .iOhneAV = iOhneAV}
    End Function

  End Class
End Namespace
