' Declares a Short-based unit type and a selection enum in which many names share values.
Namespace Enums
Public Enum Enu_EinheitTyp As Short
    enuTypOhneEinheit = 0
    enuTypStueck = 1
    enuTypLaenge = 2
    enuTypFlaeche = 3
End Enum

''' <summary>
''' Many members share a value: enuF1SelSysFlg, enuF1SelEntwSystem and enuF1SelStandardGlas are all
''' 1, and enuF1SelHolzEckVbBld and enuF1SelHolzQuerBld are both 20. Compare members by value only,
''' because ToString or Enum.GetName may return any of the names for a shared value.
''' </summary>
Public Enum Enu_F1ListeSelektion
    enuF1SelSysFlg = 1
    enuF1SelSysFlgUndVerbund = 2
    enuF1SelHolzEckVbBld = 20
    enuF1SelHolzEckVbFlg = 30
    enuF1SelHolzEckVbPfo = 91
    enuF1SelHolzEckVbRie = 101
    enuF1SelHolzQuerAufd = 11
    enuF1SelHolzQuerBld = 20
    enuF1SelHolzQuerEinlFlg = 50
    enuF1SelHolzQuerEinlBld = 52
    enuF1SelHolzQuerFlg = 60
    enuF1SelHolzQuerFlgVb = 61
    enuF1SelHolzQuerEv = 80
    enuF1SelHolzQuerPf = 90
    enuF1SelHolzQuerRie = 100
    enuF1SelHolzLaengsBldAussen = 21
    enuF1SelHolzLaengsBldInnen = 22
    enuF1SelHolzSonstZusatzteile = 150
    enuF1SelHolzSonstGlas = 200
    enuF1SelHolzSonstFuell = 201
    enuF1SelHolzSonstStulp = 202
    enuF1SelHolzSonstRolladen = 203
    enuF1SelHolzSonstSonstige = 204
    enuF1SelHolzSonstWinkelschiene = 215
    enuF1SelHolzSonstSonstigeAluteile = 217
    enuF1SelHolzSonstFlgAbdeckprofil = 219
    enuF1SelHolzSonstLeisten = 2000
    enuF1SelHolzProfArtOhneRollLeisten = 1
    enuF1SelEntwSystem = 1
    enuF1SelDuebelSystem = 2
    enuF1SelStandardGlas = 1
    enuF1SelSonderGlas = 2
    enuF1SelProfil = 0
    enuF1SelWinkelschiene = 1
    enuF1SelPfSystem = 2
    enuF1SelFormReihenfolge = 1
    enuF1RollKastensystem = 1
    enuF1RollPanzersystem = 2
    enuF1RollBediensystem = 3
    enuF1RollKasten = 4
    enuF1RollPanzer = 5
    enuF1RollBedienung = 6
    enuF1RollSystem = 1
    enuF1RollLeisten = 2
    enuF1RollAnsOben = 1
    enuF1RollAnsUnten = 2
    enuF1RollTeilungKasten = 1
    enuF1RollTeilungPanzer = 2
    enuF1RollTeilungAufdopplung = 3
    enuF1RollFormelOben = 1
    enuF1RollFormelUnten = 2
    enuF1RollFormelObenFuehrung = 3
    enuF1SystemausfuehrungJF = 1
    enuF1BedienArtJF = 2
End Enum
End Namespace
