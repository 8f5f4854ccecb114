' Represents one fixed-layout record made of three byte arrays, Singles, Shorts, Chars, two
' fixed-length strings and two byte blocks, and converts it to and from a flat byte array through
' ITransformable. Serialize creates an ArchiveStream from SizeOf and appends each field's encoded
' bytes. Deserialize reads them back from a stream over the given bytes. Serialize, Deserialize
' and SizeOf all walk the fields in one identical order, so the three lists must always be changed
' together. Clone copies the scalar values and clones every reference-typed member, so the copy
' shares no mutable state with its source.
Option Strict On
Option Explicit On
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
	
	Public NotInheritable Class sd03typ 
        Implements ISimpleCloneable(Of sd03typ), ITransformable

        ''' <summary>
        ''' Declared with upper bound 5, each of the three code arrays holds six bytes (indices 0 to
        ''' 5). That length stays fixed for the object's life, because the setters copy into these
        ''' arrays instead of replacing them.
        ''' </summary>
        Private m_funcode(5) As Byte
        Private m_funcode1(5) As Byte
        Private m_funcode2(5) As Byte
        Private m_ePrsbreite As Single
        Private m_ePrshoehe As Single
        Private m_iPrskalindex As Short
        Private m_poszubvh As Short
        Private m_vonstck As Single
        Private m_bisstck As Single
        Private m_zuschlaggeaendert As Char
        Private m_anzahlauftraege As Short
        ''' <summary>
        ''' Field initializers create these members before any constructor body runs, so the
        ''' byte-array constructor's Deserialize call finds them in place. The FixedString setters
        ''' depend on this, because they read the existing Length.
        ''' </summary>
        Private m_programmnachbearb As New FixedString(8)
        Private m_materialliste As New Byte8
        Private m_glasliste As New Byte7
        Private m_Tabnr As New FixedString(8)
        Private m_prswechsel As Char
        Private m_prsanzausf As Short
        Private m_kantelkalk As Char
        Private m_kalkberech As Char
        Private m_verglartart As Char
        Private m_verglkalkkalk As Char
        Private m_verglhandhand As Char
        Private m_verglhandkalk As Char
        Private m_planzeiten As Char
        Private m_kalkzuschlaege As Char
        Private m_anzposgerech As Short
        Private m_nuranzeigen As Char
        Private m_loeschlos As Char
        Private m_blsaufdatei As Char
        Private m_ferposind As Short
        Private m_blsskizze As Char
        Private m_sonderlos As Short
        Private m_sPreistabinfo As Char
        Private m_iPTAnzMasse As Short
        Private m_iLaufNr As Short
        Private m_sHolzCbmBezug As Char
        Private m_sIndexFertauftrag As Char
        Private m_sAlternativPos As Char
        Private m_iLaufnrStueck As Short

        ''' <summary>
        ''' Reported through the Version property only; the shown Serialize and Deserialize neither
        ''' write nor read it.
        ''' </summary>
        Private Const s_Version As Int32 = 1

        ''' <summary>
        ''' Fills each six-byte code array through Initialize with a zero byte; every other field
        ''' keeps its declared or type default.
        ''' </summary>
        Public Sub New()
            Initialize(funcode, CByte(0))
            Initialize(funcode1, CByte(0))
            Initialize(funcode2, CByte(0))
        End Sub

        ''' <summary>
        ''' Builds the record directly from serialized bytes, which must follow the field order
        ''' Serialize writes. If a read throws, the stream is still closed and the exception reaches
        ''' the caller.
        ''' </summary>
        Public Sub New(transformation As Byte())
			Deserialize(transformation)
		End Sub


        ''' <summary>
        ''' The getter returns the backing array itself, so a caller who changes its elements
        ''' changes this record. The setter never keeps the caller's array: it requires exactly the
        ''' current length of six and copies element by element. For example, a 6-byte array is
        ''' copied in, while a 5- or 7-byte array raises ArgumentOutOfRangeException and leaves the
        ''' old bytes untouched.
        ''' </summary>
        Public Property funcode As Byte()
            Get
                Return m_funcode
            End Get

            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_funcode.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_funcode, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same contract as funcode: the getter hands out the live six-byte array, and the setter
        ''' takes only a six-byte array, which it copies in.
        ''' </summary>
        Public Property funcode1 As Byte()
            Get
                Return m_funcode1
            End Get

            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_funcode1.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_funcode1, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same contract as funcode: the getter exposes the backing array, and the setter copies in
        ''' only an array of equal length.
        ''' </summary>
        Public Property funcode2 As Byte()
            Get
                Return m_funcode2
            End Get

            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_funcode2.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_funcode2, value.Length)
            End Set
        End Property

        Public Property ePrsbreite As Single
            Get
                Return m_ePrsbreite
            End Get
            Set(value As Single)
				m_ePrsbreite = value
			End Set
		End Property

		Public Property ePrshoehe As Single
			Get
				Return m_ePrshoehe
			End Get
			Set(value As Single)
				m_ePrshoehe = value
			End Set
		End Property

		Public Property iPrskalindex As Short
			Get
				Return m_iPrskalindex
			End Get
			Set(value As Short)
				m_iPrskalindex = value
			End Set
		End Property

		Public Property poszubvh As Short
			Get
				Return m_poszubvh
			End Get
			Set(value As Short)
				m_poszubvh = value
			End Set
		End Property

		Public Property vonstck As Single
			Get
				Return m_vonstck
			End Get
			Set(value As Single)
				m_vonstck = value
			End Set
		End Property

		Public Property bisstck As Single
			Get
				Return m_bisstck
			End Get
			Set(value As Single)
				m_bisstck = value
			End Set
		End Property

		Public Property zuschlaggeaendert As Char
			Get
				Return m_zuschlaggeaendert
			End Get
			Set(value As Char)
				m_zuschlaggeaendert = value
			End Set
		End Property

		Public Property anzahlauftraege As Short
			Get
				Return m_anzahlauftraege
			End Get
			Set(value As Short)
				m_anzahlauftraege = value
			End Set
		End Property

		''' <summary>
		''' The setter rebuilds the value as a new FixedString with the stored length, so this field
		''' keeps the length of eight it was created with, whatever length the assigned value has.
		''' Because the assigned instance itself is not kept, later changes to it do not reach this
		''' record.
		''' </summary>
		Public Property programmnachbearb As FixedString
			Get
				Return m_programmnachbearb
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_programmnachbearb = New FixedString(m_programmnachbearb.Length, value)
			End Set
		End Property

		''' <summary>
		''' Unlike the FixedString members, this setter stores the caller's instance. The caller and
		''' this record therefore share it until Clone or a new assignment separates them.
		''' </summary>
		Public Property materialliste As Byte8
			Get
				Return m_materialliste
			End Get
			Set(value As Byte8)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_materialliste = value
			End Set
		End Property

		''' <summary>
		''' Stores the given Byte7 by reference, with the same sharing as materialliste.
		''' </summary>
		Public Property glasliste As Byte7
			Get
				Return m_glasliste
			End Get
			Set(value As Byte7)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_glasliste = value
			End Set
		End Property

		''' <summary>
		''' Same rebuild as programmnachbearb: a new FixedString of the stored length (eight) wraps
		''' the assigned value, and the caller's instance is not kept.
		''' </summary>
		Public Property Tabnr As FixedString
			Get
				Return m_Tabnr
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_Tabnr = New FixedString(m_Tabnr.Length, value)
			End Set
		End Property

		Public Property prswechsel As Char
			Get
				Return m_prswechsel
			End Get
			Set(value As Char)
				m_prswechsel = value
			End Set
		End Property

		Public Property prsanzausf As Short
			Get
				Return m_prsanzausf
			End Get
			Set(value As Short)
				m_prsanzausf = value
			End Set
		End Property

		Public Property kantelkalk As Char
			Get
				Return m_kantelkalk
			End Get
			Set(value As Char)
				m_kantelkalk = value
			End Set
		End Property

		Public Property kalkberech As Char
			Get
				Return m_kalkberech
			End Get
			Set(value As Char)
				m_kalkberech = value
			End Set
		End Property

		Public Property verglartart As Char
			Get
				Return m_verglartart
			End Get
			Set(value As Char)
				m_verglartart = value
			End Set
		End Property

		Public Property verglkalkkalk As Char
			Get
				Return m_verglkalkkalk
			End Get
			Set(value As Char)
				m_verglkalkkalk = value
			End Set
		End Property

		Public Property verglhandhand As Char
			Get
				Return m_verglhandhand
			End Get
			Set(value As Char)
				m_verglhandhand = value
			End Set
		End Property

		Public Property verglhandkalk As Char
			Get
				Return m_verglhandkalk
			End Get
			Set(value As Char)
				m_verglhandkalk = value
			End Set
		End Property

		Public Property planzeiten As Char
			Get
				Return m_planzeiten
			End Get
			Set(value As Char)
				m_planzeiten = value
			End Set
		End Property

		Public Property kalkzuschlaege As Char
			Get
				Return m_kalkzuschlaege
			End Get
			Set(value As Char)
				m_kalkzuschlaege = value
			End Set
		End Property

		Public Property anzposgerech As Short
			Get
				Return m_anzposgerech
			End Get
			Set(value As Short)
				m_anzposgerech = value
			End Set
		End Property

		Public Property nuranzeigen As Char
			Get
				Return m_nuranzeigen
			End Get
			Set(value As Char)
				m_nuranzeigen = value
			End Set
		End Property

		Public Property loeschlos As Char
			Get
				Return m_loeschlos
			End Get
			Set(value As Char)
				m_loeschlos = value
			End Set
		End Property

		Public Property blsaufdatei As Char
			Get
				Return m_blsaufdatei
			End Get
			Set(value As Char)
				m_blsaufdatei = value
			End Set
		End Property

		Public Property ferposind As Short
			Get
				Return m_ferposind
			End Get
			Set(value As Short)
				m_ferposind = value
			End Set
		End Property

		Public Property blsskizze As Char
			Get
				Return m_blsskizze
			End Get
			Set(value As Char)
				m_blsskizze = value
			End Set
		End Property

		Public Property sonderlos As Short
			Get
				Return m_sonderlos
			End Get
			Set(value As Short)
				m_sonderlos = value
			End Set
		End Property

		Public Property sPreistabinfo As Char
			Get
				Return m_sPreistabinfo
			End Get
			Set(value As Char)
				m_sPreistabinfo = value
			End Set
		End Property

		Public Property iPTAnzMasse As Short
			Get
				Return m_iPTAnzMasse
			End Get
			Set(value As Short)
				m_iPTAnzMasse = value
			End Set
		End Property

		Public Property iLaufNr As Short
			Get
				Return m_iLaufNr
			End Get
			Set(value As Short)
				m_iLaufNr = value
			End Set
		End Property

		Public Property sHolzCbmBezug As Char
			Get
				Return m_sHolzCbmBezug
			End Get
			Set(value As Char)
				m_sHolzCbmBezug = value
			End Set
		End Property

		Public Property sIndexFertauftrag As Char
			Get
				Return m_sIndexFertauftrag
			End Get
			Set(value As Char)
				m_sIndexFertauftrag = value
			End Set
		End Property

		Public Property sAlternativPos As Char
			Get
				Return m_sAlternativPos
			End Get
			Set(value As Char)
				m_sAlternativPos = value
			End Set
		End Property

		Public Property iLaufnrStueck As Short
			Get
				Return m_iLaufnrStueck
			End Get
			Set(value As Short)
				m_iLaufnrStueck = value
			End Set
		End Property


        ''' <summary>
        ''' Returns the constant s_Version. No bytes for it appear in Serialize's output, so the
        ''' byte image itself does not say which version wrote it.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads every field in the same order Serialize writes them. Swapping, inserting or
        ''' removing a line here without the same change in Serialize and SizeOf would shift every
        ''' later field onto the wrong bytes. The targets are properties, and wherever a value is
        ''' written back to a property, Visual Basic does so through its setter. That keeps the
        ''' six-byte length check for the code arrays and the fixed eight length for the FixedString
        ''' members.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            ' If a read fails midway, the fields read before it keep their new values and the rest
            ' keep their previous ones. The Finally block still closes the stream.
            Try
                Utility.Deserialize(archive, funcode)
                Utility.Deserialize(archive, funcode1)
                Utility.Deserialize(archive, funcode2)
                Utility.Deserialize(archive, ePrsbreite)
                Utility.Deserialize(archive, ePrshoehe)
                Utility.Deserialize(archive, iPrskalindex)
                Utility.Deserialize(archive, poszubvh)
                Utility.Deserialize(archive, vonstck)
                Utility.Deserialize(archive, bisstck)
                Utility.Deserialize(archive, zuschlaggeaendert)
                Utility.Deserialize(archive, anzahlauftraege)
                Utility.Deserialize(archive, programmnachbearb)
                Utility.Deserialize(archive, materialliste)
                Utility.Deserialize(archive, glasliste)
                Utility.Deserialize(archive, Tabnr)
                Utility.Deserialize(archive, prswechsel)
                Utility.Deserialize(archive, prsanzausf)
                Utility.Deserialize(archive, kantelkalk)
                Utility.Deserialize(archive, kalkberech)
                Utility.Deserialize(archive, verglartart)
                Utility.Deserialize(archive, verglkalkkalk)
                Utility.Deserialize(archive, verglhandhand)
                Utility.Deserialize(archive, verglhandkalk)
                Utility.Deserialize(archive, planzeiten)
                Utility.Deserialize(archive, kalkzuschlaege)
                Utility.Deserialize(archive, anzposgerech)
                Utility.Deserialize(archive, nuranzeigen)
                Utility.Deserialize(archive, loeschlos)
                Utility.Deserialize(archive, blsaufdatei)
                Utility.Deserialize(archive, ferposind)
                Utility.Deserialize(archive, blsskizze)
                Utility.Deserialize(archive, sonderlos)
                Utility.Deserialize(archive, sPreistabinfo)
                Utility.Deserialize(archive, iPTAnzMasse)
                Utility.Deserialize(archive, iLaufNr)
                Utility.Deserialize(archive, sHolzCbmBezug)
                Utility.Deserialize(archive, sIndexFertauftrag)
                Utility.Deserialize(archive, sAlternativPos)
                Utility.Deserialize(archive, iLaufnrStueck)
            Finally
                ' Runs on success and on failure alike, so the stream over the input bytes is
                ' always released.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes into the new record's own code arrays through their getters, which expose the
        ''' backing storage, so no setter or length check is involved. The FixedString, Byte8 and
        ''' Byte7 members are cloned, so the copy shares no reference with the source.
        ''' </summary>
        Public Function Clone() As sd03typ Implements ISimpleCloneable(Of sd03typ).Clone
            Dim copy As New sd03typ

            Array.Copy(funcode, copy.funcode, funcode.Length)
            Array.Copy(funcode1, copy.funcode1, funcode1.Length)
            Array.Copy(funcode2, copy.funcode2, funcode2.Length)
            copy.ePrsbreite = ePrsbreite
            copy.ePrshoehe = ePrshoehe
            copy.iPrskalindex = iPrskalindex
            copy.poszubvh = poszubvh
            copy.vonstck = vonstck
            copy.bisstck = bisstck
            copy.zuschlaggeaendert = zuschlaggeaendert
            copy.anzahlauftraege = anzahlauftraege
            ' The cloned FixedString then passes through the setter, which wraps it in another
            ' FixedString of length eight.
            copy.programmnachbearb = programmnachbearb.Clone
            copy.materialliste = materialliste.Clone
            copy.glasliste = glasliste.Clone
            copy.Tabnr = Tabnr.Clone
            copy.prswechsel = prswechsel
            copy.prsanzausf = prsanzausf
            copy.kantelkalk = kantelkalk
            copy.kalkberech = kalkberech
            copy.verglartart = verglartart
            copy.verglkalkkalk = verglkalkkalk
            copy.verglhandhand = verglhandhand
            copy.verglhandkalk = verglhandkalk
            copy.planzeiten = planzeiten
            copy.kalkzuschlaege = kalkzuschlaege
            copy.anzposgerech = anzposgerech
            copy.nuranzeigen = nuranzeigen
            copy.loeschlos = loeschlos
            copy.blsaufdatei = blsaufdatei
            copy.ferposind = ferposind
            copy.blsskizze = blsskizze
            copy.sonderlos = sonderlos
            copy.sPreistabinfo = sPreistabinfo
            copy.iPTAnzMasse = iPTAnzMasse
            copy.iLaufNr = iLaufNr
            copy.sHolzCbmBezug = sHolzCbmBezug
            copy.sIndexFertauftrag = sIndexFertauftrag
            copy.sAlternativPos = sAlternativPos
            copy.iLaufnrStueck = iLaufnrStueck

            Return copy
        End Function

        ''' <summary>
        ''' Adds up the encoded size of every field, in the same order as Serialize. Serialize uses
        ''' this sum to create its ArchiveStream, so a field serialized there but left out here
        ''' makes the two disagree. Each code array contributes whatever Utility.SizeOf reports for
        ''' a six-byte array.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(funcode)
            size += Utility.SizeOf(funcode1)
            size += Utility.SizeOf(funcode2)
            size += Utility.SizeOf(ePrsbreite)
            size += Utility.SizeOf(ePrshoehe)
            size += Utility.SizeOf(iPrskalindex)
            size += Utility.SizeOf(poszubvh)
            size += Utility.SizeOf(vonstck)
            size += Utility.SizeOf(bisstck)
            size += Utility.SizeOf(zuschlaggeaendert)
            size += Utility.SizeOf(anzahlauftraege)
            size += Utility.SizeOf(programmnachbearb)
            size += Utility.SizeOf(materialliste)
            size += Utility.SizeOf(glasliste)
            size += Utility.SizeOf(Tabnr)
            size += Utility.SizeOf(prswechsel)
            size += Utility.SizeOf(prsanzausf)
            size += Utility.SizeOf(kantelkalk)
            size += Utility.SizeOf(kalkberech)
            size += Utility.SizeOf(verglartart)
            size += Utility.SizeOf(verglkalkkalk)
            size += Utility.SizeOf(verglhandhand)
            size += Utility.SizeOf(verglhandkalk)
            size += Utility.SizeOf(planzeiten)
            size += Utility.SizeOf(kalkzuschlaege)
            size += Utility.SizeOf(anzposgerech)
            size += Utility.SizeOf(nuranzeigen)
            size += Utility.SizeOf(loeschlos)
            size += Utility.SizeOf(blsaufdatei)
            size += Utility.SizeOf(ferposind)
            size += Utility.SizeOf(blsskizze)
            size += Utility.SizeOf(sonderlos)
            size += Utility.SizeOf(sPreistabinfo)
            size += Utility.SizeOf(iPTAnzMasse)
            size += Utility.SizeOf(iLaufNr)
            size += Utility.SizeOf(sHolzCbmBezug)
            size += Utility.SizeOf(sIndexFertauftrag)
            size += Utility.SizeOf(sAlternativPos)
            size += Utility.SizeOf(iLaufnrStueck)
            Return size
        End Function

        ''' <summary>
        ''' Appends each field's encoded bytes, in the order Deserialize reads them, to an
        ''' ArchiveStream created from SizeOf, then returns the stream's contents as a new array.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf)
            Dim transformation As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(funcode))
                archive.WriteBytes(Utility.Serialize(funcode1))
                archive.WriteBytes(Utility.Serialize(funcode2))
                archive.WriteBytes(Utility.Serialize(ePrsbreite))
                archive.WriteBytes(Utility.Serialize(ePrshoehe))
                archive.WriteBytes(Utility.Serialize(iPrskalindex))
                archive.WriteBytes(Utility.Serialize(poszubvh))
                archive.WriteBytes(Utility.Serialize(vonstck))
                archive.WriteBytes(Utility.Serialize(bisstck))
                archive.WriteBytes(Utility.Serialize(zuschlaggeaendert))
                archive.WriteBytes(Utility.Serialize(anzahlauftraege))
                archive.WriteBytes(Utility.Serialize(programmnachbearb))
                archive.WriteBytes(Utility.Serialize(materialliste))
                archive.WriteBytes(Utility.Serialize(glasliste))
                archive.WriteBytes(Utility.Serialize(Tabnr))
                archive.WriteBytes(Utility.Serialize(prswechsel))
                archive.WriteBytes(Utility.Serialize(prsanzausf))
                archive.WriteBytes(Utility.Serialize(kantelkalk))
                archive.WriteBytes(Utility.Serialize(kalkberech))
                archive.WriteBytes(Utility.Serialize(verglartart))
                archive.WriteBytes(Utility.Serialize(verglkalkkalk))
                archive.WriteBytes(Utility.Serialize(verglhandhand))
                archive.WriteBytes(Utility.Serialize(verglhandkalk))
                archive.WriteBytes(Utility.Serialize(planzeiten))
                archive.WriteBytes(Utility.Serialize(kalkzuschlaege))
                archive.WriteBytes(Utility.Serialize(anzposgerech))
                archive.WriteBytes(Utility.Serialize(nuranzeigen))
                archive.WriteBytes(Utility.Serialize(loeschlos))
                archive.WriteBytes(Utility.Serialize(blsaufdatei))
                archive.WriteBytes(Utility.Serialize(ferposind))
                archive.WriteBytes(Utility.Serialize(blsskizze))
                archive.WriteBytes(Utility.Serialize(sonderlos))
                archive.WriteBytes(Utility.Serialize(sPreistabinfo))
                archive.WriteBytes(Utility.Serialize(iPTAnzMasse))
                archive.WriteBytes(Utility.Serialize(iLaufNr))
                archive.WriteBytes(Utility.Serialize(sHolzCbmBezug))
                archive.WriteBytes(Utility.Serialize(sIndexFertauftrag))
                archive.WriteBytes(Utility.Serialize(sAlternativPos))
                archive.WriteBytes(Utility.Serialize(iLaufnrStueck))
                ' ToArray is taken inside the Try, before the Finally closes the stream. If any
                ' write throws, the Return is never reached and the exception propagates to the
                ' caller.
                transformation = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return transformation
        End Function
    End Class
End Namespace
