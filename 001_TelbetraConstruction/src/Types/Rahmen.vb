' Holds plain data records for adjacent panes, a frame-change structure and a calculation entry,
' and each one returns an independent copy from Clone. WechselGebilde also implements
' ITransformable and converts itself to and from a byte array through ArchiveStream. SizeOf sizes
' the output buffer, Serialize writes the fields, and Deserialize reads them back in the same
' order. That shared field order is the whole byte format. Its fixed-length arrays are created
' once by field initializers. Their setters copy elements into that storage instead of replacing
' it, which Clone and Deserialize depend on.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Types
Imports Telbetra.Framework.Utility

Namespace Types

	'! Klasse für die benachbarten Scheiben und den iVSTTab-Eigenschaften
	Public NotInheritable Class VstAnliegendeScheiben
		Implements ISimpleCloneable(Of VstAnliegendeScheiben)

		'! Scheibennummer
		Public Property iGlasNr() As Short

		'! Glasart
		Public Property iGlasArt() As Short

		''' <summary>
		''' Copies all five Short properties into a new instance, so the copy shares nothing with
		''' the original. The properties are declared below this method, which Visual Basic allows.
		''' </summary>
		Public Function Clone() As VstAnliegendeScheiben Implements ISimpleCloneable(Of VstAnliegendeScheiben).Clone
			Return New VstAnliegendeScheiben With {
				.iGlasNr = iGlasNr,
				.iGlasArt = iGlasArt,
				.iWas = iWas,
				.iIdx = iIdx,
				.iLage = iLage
			}
		End Function

		Public Property iWas() As Short

		Public Property iIdx() As Short

		Public Property iLage() As Short
	End Class

	''' <summary>
	''' Combines fixed-length Short and Single arrays, flags and an echtkoord point. It implements
	''' ITransformable so the whole record can be written to a byte array and read back from one.
	''' </summary>
	Public NotInheritable Class WechselGebilde
		Implements ISimpleCloneable(Of WechselGebilde), ITransformable

		''' <summary>
		''' Returned only through Version; Serialize and Deserialize neither write nor read it.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public Property iEckNr() As Short

		Public Property iUrGeteilt() As Short

		''' <summary>
		''' New Short(2) {} gives indices 0 to 2, so this array always has three elements, and the
		''' setter below never replaces it.
		''' </summary>
		Private m_iWteile As Short() = New Short(2) {}

		''' <summary>
		''' The getter returns the internal array itself, so writing an element through the returned
		''' reference changes this object. The setter copies element by element instead. A
		''' three-element array is accepted, a two- or four-element array throws
		''' ArgumentOutOfRangeException, and Nothing throws ArgumentNullException.
		''' </summary>
		Public Property iWteile() As Short()
			Get
				Return m_iWteile
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iWteile.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iWteile, value.Length)
			End Set
		End Property

		Private m_iWlage As Short() = New Short(2) {}

		Public Property iWlage() As Short()
			Get
				Return m_iWlage
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iWlage.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iWlage, value.Length)
			End Set
		End Property

		Public Property iTeilt() As Short

		Public Property iLage() As Short

		'! Klinkschnitt (Aufmassrahmen) vorhanden
		Public Property bKlinkschnitt() As Boolean

		'! Rahmenkenner für neuen Rahmen (ungeradlinigen Rahmen geteilt)
		Public Property iGegen() As Short

		Public Property iLageG() As Short

		'! Klinkschnitt Gegenrahmen(vorhanden)
		Public Property bKlinkschnittG() As Boolean

		'! Kennung Auffüllprofil am Gegenrahmen
		Public Property bWsG() As Boolean

		Public Property bEcht() As Boolean

		''' <summary>
		''' Unlike the array properties, tSchnitt is replaced by reference on assignment, so the
		''' assigned echtkoord object is shared with the caller. Only Nothing is rejected.
		''' </summary>
		Private m_tSchnitt As echtkoord = New echtkoord()

		'! Schnittpunkt(e)koordinaten Echtpar
		Public Property tSchnitt() As echtkoord
			Get
				Return m_tSchnitt
			End Get
			Set(value As echtkoord)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_tSchnitt = value
			End Set
		End Property

		''' <summary>
		''' Has four elements, indices 0 to 3. eYt, eXg and eYg below follow the same four-element,
		''' copy-in setter rule.
		''' </summary>
		Private m_eXt As Single() = New Single(3) {}

		'! x-Werte des Rahmenschnittes
		Public Property eXt() As Single()
			Get
				Return m_eXt
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eXt.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eXt, value.Length)
			End Set
		End Property

		Private m_eYt As Single() = New Single(3) {}

		'! y-Werte des Rahmenschnittes
		Public Property eYt() As Single()
			Get
				Return m_eYt
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eYt.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eYt, value.Length)
			End Set
		End Property

		Private m_eXg As Single() = New Single(3) {}

		'! x-Werte des Gegenrahmens
		Public Property eXg() As Single()
			Get
				Return m_eXg
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eXg.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eXg, value.Length)
			End Set
		End Property

		Private m_eYg As Single() = New Single(3) {}

		'! y-Werte des Gegenrahmens
		Public Property eYg() As Single()
			Get
				Return m_eYg
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eYg.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eYg, value.Length)
			End Set
		End Property

		''' <summary>
		''' Reports the constant s_Version, which is 1 for every instance.
		''' </summary>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' The arrays already exist from the field initializers when this runs, so each
		''' Utility.Initialize call works on storage of its final length. Scalar properties keep
		''' their type defaults.
		''' </summary>
		Public Sub New()
			Utility.Initialize(iWteile, 0S)
			Utility.Initialize(iWlage, 0S)
			Utility.Initialize(eXt, 0.0F)
			Utility.Initialize(eYt, 0.0F)
			Utility.Initialize(eXg, 0.0F)
			Utility.Initialize(eYg, 0.0F)
		End Sub

		''' <summary>
		''' Builds an instance from bytes produced by Serialize. Field initializers run first, so
		''' Deserialize reads into arrays that already have their fixed lengths.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Reads the fields in exactly the order Serialize writes them. Moving, adding or removing
		''' a line on one side but not the other shifts every later field and corrupts the result.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim istream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(istream, iEckNr)
				Utility.Deserialize(istream, iUrGeteilt)
				Utility.Deserialize(istream, iWteile)
				Utility.Deserialize(istream, iWlage)
				Utility.Deserialize(istream, iTeilt)
				Utility.Deserialize(istream, iLage)
				Utility.Deserialize(istream, bKlinkschnitt)
				Utility.Deserialize(istream, iGegen)
				Utility.Deserialize(istream, iLageG)
				Utility.Deserialize(istream, bKlinkschnittG)
				Utility.Deserialize(istream, bWsG)
				Utility.Deserialize(istream, bEcht)
				Utility.Deserialize(istream, tSchnitt)
				Utility.Deserialize(istream, eXt)
				Utility.Deserialize(istream, eYt)
				Utility.Deserialize(istream, eXg)
				Utility.Deserialize(istream, eYg)
			Finally
				' Runs whether or not a read throws, so the stream is closed in every case. A read
				' exception still reaches the caller after the close.
				istream.Flush()
				istream.Close()
			End Try
		End Sub

		''' <summary>
		''' Array properties are copied element by element into the clone's own arrays, so changing
		''' the copy's arrays leaves this instance untouched. tSchnitt is set from its own Clone
		''' rather than from the shared reference.
		''' </summary>
		Public Function Clone() As WechselGebilde Implements ISimpleCloneable(Of WechselGebilde).Clone
			Dim clon = New WechselGebilde()
			clon.iEckNr = iEckNr
			clon.iUrGeteilt = iUrGeteilt
			Array.Copy(iWteile, clon.iWteile, iWteile.Length)
			Array.Copy(iWlage, clon.iWlage, iWlage.Length)
			clon.iTeilt = iTeilt
			clon.iLage = iLage
			clon.bKlinkschnitt = bKlinkschnitt
			clon.iGegen = iGegen
			clon.iLageG = iLageG
			clon.bKlinkschnittG = bKlinkschnittG
			clon.bWsG = bWsG
			clon.bEcht = bEcht
			clon.tSchnitt = tSchnitt.Clone()
			Array.Copy(eXt, clon.eXt, eXt.Length)
			Array.Copy(eYt, clon.eYt, eYt.Length)
			Array.Copy(eXg, clon.eXg, eXg.Length)
			Array.Copy(eYg, clon.eYg, eYg.Length)
			Return clon
		End Function

		''' <summary>
		''' Sums the serialized size of each field, in the same order as Serialize. Serialize uses
		''' this total to size its ArchiveStream, so a field added there also needs its term here.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 + Utility.SizeOf(iEckNr) + Utility.SizeOf(iUrGeteilt) + Utility.SizeOf(iWteile) + Utility.SizeOf(iWlage) + Utility.SizeOf(iTeilt) + Utility.SizeOf(iLage) + Utility.SizeOf(bKlinkschnitt) + Utility.SizeOf(iGegen) + Utility.SizeOf(iLageG) + Utility.SizeOf(bKlinkschnittG) + Utility.SizeOf(bWsG) + Utility.SizeOf(bEcht) + Utility.SizeOf(tSchnitt) + Utility.SizeOf(eXt) + Utility.SizeOf(eYt) + Utility.SizeOf(eXg) + Utility.SizeOf(eYg)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim ostream As New ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				ostream.WriteBytes(Utility.Serialize(iEckNr))
				ostream.WriteBytes(Utility.Serialize(iUrGeteilt))
				ostream.WriteBytes(Utility.Serialize(iWteile))
				ostream.WriteBytes(Utility.Serialize(iWlage))
				ostream.WriteBytes(Utility.Serialize(iTeilt))
				ostream.WriteBytes(Utility.Serialize(iLage))
				ostream.WriteBytes(Utility.Serialize(bKlinkschnitt))
				ostream.WriteBytes(Utility.Serialize(iGegen))

				ostream.WriteBytes(Utility.Serialize(iLageG))
				ostream.WriteBytes(Utility.Serialize(bKlinkschnittG))
				ostream.WriteBytes(Utility.Serialize(bWsG))
				ostream.WriteBytes(Utility.Serialize(bEcht))
				ostream.WriteBytes(Utility.Serialize(tSchnitt))
				ostream.WriteBytes(Utility.Serialize(eXt))
				ostream.WriteBytes(Utility.Serialize(eYt))
				ostream.WriteBytes(Utility.Serialize(eXg))
				ostream.WriteBytes(Utility.Serialize(eYg))
				' The byte array is taken before the Finally block closes the stream. If any write
				' throws, the exception leaves the method after the close and no array is
				' returned.
				result = ostream.ToArray()
			Finally
				ostream.Flush()
				ostream.Close()
			End Try
			Return result
		End Function
	End Class

	''' <summary>
	''' A flat record of Short, Single, Boolean and String values. Clone can use an object
	''' initializer because no member holds an array.
	''' </summary>
	Public NotInheritable Class VstBerechnung
		Implements ISimpleCloneable(Of VstBerechnung)

		Public Property iWas() As Short

		Public Property iIdx() As Short

		Public Property iBgrpNr() As Short

		Public Property iUeb() As Short

		Public Property iZus() As Short

		Public Property bSenkrecht() As Boolean

		Public Property bAufbauNrChange() As Boolean

		Public Property bKeineIyBetrachtung() As Boolean

		Public Property bVerstaerktNachBeschlag() As Boolean

		Public Property iAusfNr() As Short

		Public Property iIdxAusf() As Short

		Public Property iStdPtr() As Short

		Public Property iUrStdPtr() As Short

		Public Property iVstTab() As Short

		Public Property iAufbauNr() As Short

		Public Property eLg() As Single

		Public Property eLgIxIy() As Single

		Public Property eIx() As Single

		''' <summary>
		''' Starts as String.Empty and the setter rejects Nothing, so sVstVar is never Nothing; an
		''' empty string is allowed.
		''' </summary>
		Private m_sVstVar As String = String.Empty

		Public Property sVstVar() As String
			Get
				Return m_sVstVar
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				m_sVstVar = value
			End Set
		End Property

		''' <summary>
		''' Copies every property into a new instance. sVstVar shares the same string, which is
		''' immutable, so neither object can change the other through it.
		''' </summary>
		Public Function Clone() As VstBerechnung Implements ISimpleCloneable(Of VstBerechnung).Clone
			Return New VstBerechnung With {
				.iWas = iWas,
				.iIdx = iIdx,
				.iBgrpNr = iBgrpNr,
				.iUeb = iUeb,
				.iZus = iZus,
				.bSenkrecht = bSenkrecht,
				.bAufbauNrChange = bAufbauNrChange,
				.bKeineIyBetrachtung = bKeineIyBetrachtung,
				.bVerstaerktNachBeschlag = bVerstaerktNachBeschlag,
				.iAusfNr = iAusfNr,
				.iIdxAusf = iIdxAusf,
				.iStdPtr = iStdPtr,
				.iUrStdPtr = iUrStdPtr,
				.iVstTab = iVstTab,
				.iAufbauNr = iAufbauNr,
				.eLg = eLg,
				.eLgIxIy = eLgIxIy,
				.eIx = eIx,
				.sVstVar = sVstVar
			}
		End Function
	End Class
End Namespace
