Imports Telbetra.Framework

Namespace Types
  ' <summary>
  ' Struktur mit Feldern gleich dem globalen Satz
  ' </summary>
  Public NotInheritable Class Tzdirekt
    Implements ISimpleCloneable(Of Tzdirekt)

    ' <summary>
    ' Länge der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsp() As Integer

    ' <summary>
    ' Breite der Kontur der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsb() As Integer

    ' <summary>
    ' Länge der Kontur der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsg() As Integer

    ' <summary>
    ' Tiefe des Schloßblechauschnitts der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsd() As Integer

    ' <summary>
    ' Länge der Leiste der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsm() As Integer

    ' <summary>
    ' Länge des Sprossenhalters der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlsr() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Zwischenglas/Zierleisten der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzlzw() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Wind- und Dichtprofile der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzwie() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Sonderteile der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzsko() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Wetterschutzbleche der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzumr() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Sicherheitszählerräder der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzzei() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Fittings der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzfit() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Montagehilfsplatten der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzmpl() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Prüfstab-Abdeckleisten der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzpab() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Grenzmaßhilfen der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzgmx() As Integer

    ' <summary>
    ' Anzahl der zugewiesenen Festigkeitsprofile der programmintern übergebenen shm in mm
    ' </summary>
    Public Property anzfix() As Integer

    ' <summary>
    ' Merker für Start zugewiesenen Teile für Anzahl Elemente  
    ' </summary>
    Public Property startlse() As Integer

    ' <summary>
    ' Merker für Start zugewiesenen Teile für Profilvarianten  
    ' </summary>
    Public Property startlsp() As Integer

    ' <summary>
    ' Merker für Ende zugewiesenen Teile für Profilvarianten  
    ' </summary>
    Public Property endelsp() As Integer

    ''' <summary>
    ''' Returns an independent copy. All members are Integer values, so nothing is shared with the
    ''' original.
    ''' </summary>
    Public Function Clone() As Tzdirekt Implements ISimpleCloneable(Of Tzdirekt).Clone
      ' The order of the assignments does not matter, because each one sets a separate property.
      ' Every property must be listed, though. A property left out comes back as 0 in the copy
      ' without any error.
      Return New Tzdirekt() With {.anzlsp = anzlsp, _
                                  .anzlsb = anzlsb, _
                                  .anzlsg = anzlsg, _
                                  .anzlsd = anzlsd, _
                                  .anzlsm = anzlsm, _
                                  .anzlsr = anzlsr, _
                                  .anzlzw = anzlzw, _
                                  .anzsko = anzsko, _
                                  .anzwie = anzwie, _
                                  .anzumr = anzumr, _
                                  .anzzei = anzzei, _
                                  .anzfit = anzfit, _
                                  .anzmpl = anzmpl, _
                                  .anzpab = anzpab, _
                                  .anzgmx = anzgmx, _
                                  .anzfix = anzfix, _
                                  .startlse = startlse, _
                                  .startlsp = startlsp, _
                                  .endelsp = endelsp}
    End Function

  End Class
End Namespace
