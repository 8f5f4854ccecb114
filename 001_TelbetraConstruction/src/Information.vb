Imports System.Reflection
Imports System.Runtime.InteropServices

' Anpassen der Assemblyinformationen ist über die Eigenschaften
' des Projekts möglich. Sie können hier die Verbindung
' der Assemblyinformationen ändern.

' Die Überprüfung festlegen
<Assembly: CLSCompliant(True)> 
<Assembly: ComVisible(False)> 
