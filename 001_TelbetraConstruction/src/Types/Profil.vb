Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework.Types
Imports Telbetra.Framework.Utility

Namespace Types

	''' <summary>Klasse für die Abhängigkeiten von umzurechnenden Profilprüfungen bzgl Senkrecht</summary>
	Public NotInheritable Class VstProfilZuordnung
		Implements ISimpleCloneable(Of VstProfilZuordnung)

		'! Zu ersetzendes Profil für die Konstruktion
		Public Property iWo() As Short
		Public Property iIdxWo() As Short

		'! Ersetzendes Profil für die Konstruktion
		Public Property iWas() As Short
		Public Property iIdxWas() As Short
		Public Property iStdPtrWas() As Short

		Public Property iStufe() As Short

		''' <summary>
		''' All members are Short values, so this member-wise copy is a full, independent copy. A
		''' property added later must also be listed here, or the clone silently gets zero for it.
		''' </summary>
		Public Function Clone() As VstProfilZuordnung Implements ISimpleCloneable(Of VstProfilZuordnung).Clone
			Return New VstProfilZuordnung With {
				.iWo = iWo,
				.iIdxWo = iIdxWo,
				.iWas = iWas,
				.iIdxWas = iIdxWas,
				.iStdPtrWas = iStdPtrWas,
				.iStufe = iStufe
			}
		End Function
	End Class

	''' <summary>Profilanpassung des aktuellen Struktur-Aufbaus um die Bauart-Materialien für Ix bzw. Iy</summary>
	Public NotInheritable Class VSTFluegelAnpassung
		Implements ISimpleCloneable(Of VSTFluegelAnpassung)

		'! Konstruktionsindex
		Public Property iIdx() As Short

		Public Property iStdPtr() As Short

		'! Flügel
		Public Property iVst() As Short

		'! Konstruktions-Aufbau-Nummer
		Public Property iAufbauNr() As Short

		'! Wert für Profil bei Lastfall x
		Public Property eIx() As Single

		'! Wert für Profil bei Lastfall y
		Public Property eIy() As Single

		''' <summary>
		''' Every Short and Single is copied by value, so the clone shares nothing with the source.
		''' A property left out here reads as zero in the clone.
		''' </summary>
		Public Function Clone() As VSTFluegelAnpassung Implements ISimpleCloneable(Of VSTFluegelAnpassung).Clone
			Return New VSTFluegelAnpassung With {
				.iIdx = iIdx,
				.iStdPtr = iStdPtr,
				.iVst = iVst,
				.iAufbauNr = iAufbauNr,
				.eIx = eIx,
				.eIy = eIy
			}
		End Function
	End Class
End Namespace
