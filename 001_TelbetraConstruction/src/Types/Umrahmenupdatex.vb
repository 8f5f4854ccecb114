' Holds one fixed-layout binary record and converts it to and from bytes through Utility and
' Framework.IO.ArchiveStream. Its members are single bytes, Byte2 and Byte4 values, Byte11X and
' Byte20X values, a five-entry fbwerte array and a four-entry tNF array. Deserialize, SizeOf and
' Serialize handle the same 23 members in the same order, typ first and sVarNF last, and that
' order alone defines the layout. The two arrays are created with the object and prepared in
' New(). Their setters copy into those arrays instead of replacing them, so their lengths never
' change.
Namespace Types

	Public NotInheritable Class UMrahmenupdateX
		Implements ITransformable
		Implements ISimpleCloneable(Of UMrahmenupdateX)

		Private m_typ As Byte
		Private m_idnr1 As New Byte2
		Private m_idnr2 As Byte
		Private m_idnr3 As Byte
		Private m_ebvon As Byte
		Private m_ebbis As Byte
		Private m_chbyte As Byte
		Private m_breite As New Byte4
		Private m_kzprof As Byte
		Private m_profnr As New Byte11X
		Private m_aprofnr As New Byte11X
		Private m_kzeckA As Byte
		Private m_eckvbA As New Byte11X
		Private m_kzeckE As Byte
		Private m_eckvbE As New Byte11X
		Private m_text As New Byte20X
		Private m_segm As New Byte2
		Private m_bldrunten As Byte
		Private m_kzfb As Byte
		''' <summary>
		''' (4) is the upper bound, so fbwerte has five entries, indices 0 to 4, and its setter
		''' accepts only arrays of exactly that length.
		''' </summary>
		Private m_fbwerte(4) As Byte4
		Private m_iAnzNF As New Byte2
		''' <summary>
		''' Four entries, indices 0 to 3. iAnzNF is a separate field and is never passed to a tNF
		''' call here, so the number of tNF entries handled does not follow it.
		''' </summary>
		Private m_tNF(3) As UMnutfalzX
		Private m_sVarNF As New Byte11X

		''' <summary>
		''' Reported through Version only; Serialize writes no marker, so the layout is fixed by
		''' member order, not by anything in the bytes.
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' Fields declared with New already hold instances, but the two arrays are only sized by
		''' their declarations, so they go to Utility.Initialize before any other member uses them.
		''' </summary>
		Public Sub New()
			Utility.Initialize(fbwerte)
			Utility.Initialize(tNF)
		End Sub
		''' <summary>
		''' Like New(), this constructor runs Utility.Initialize over both arrays, then fills the
		''' record from the bytes read.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Me.New()
			Deserialize(transformation)
		End Sub

		Public Property typ As Byte
			Set(value As Byte)
				m_typ = value
			End Set
			Get
				Return m_typ
			End Get
		End Property

		Public Property idnr1 As Byte2
			Set(value As Byte2)
				' As with every object-typed setter here, Nothing is refused because Clone, SizeOf
				' and Serialize dereference the field unchecked; the caller's instance is stored
				' and shared, not copied.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_idnr1 = value
			End Set
			Get
				Return m_idnr1
			End Get
		End Property
		Public Property idnr2 As Byte
			Set(value As Byte)
				m_idnr2 = value
			End Set
			Get
				Return m_idnr2
			End Get
		End Property
		Public Property idnr3 As Byte
			Set(value As Byte)
				m_idnr3 = value
			End Set
			Get
				Return m_idnr3
			End Get
		End Property
		Public Property ebvon As Byte
			Set(value As Byte)
				m_ebvon = value
			End Set
			Get
				Return m_ebvon
			End Get
		End Property
		Public Property ebbis As Byte
			Set(value As Byte)
				m_ebbis = value
			End Set
			Get
				Return m_ebbis
			End Get
		End Property
		Public Property chbyte As Byte
			Set(value As Byte)
				m_chbyte = value
			End Set
			Get
				Return m_chbyte
			End Get
		End Property
		Public Property breite As Byte4
			Set(value As Byte4)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_breite = value
			End Set
			Get
				Return m_breite
			End Get
		End Property
		Public Property kzprof As Byte
			Set(value As Byte)
				m_kzprof = value
			End Set
			Get
				Return m_kzprof
			End Get
		End Property
		Public Property profnr As Byte11X
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_profnr = value
			End Set
			Get
				Return m_profnr
			End Get
		End Property
		Public Property aprofnr As Byte11X
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_aprofnr = value
			End Set
			Get
				Return m_aprofnr
			End Get
		End Property
		Public Property kzeckA As Byte
			Set(value As Byte)
				m_kzeckA = value
			End Set
			Get
				Return m_kzeckA
			End Get
		End Property
		Public Property eckvbA As Byte11X
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbA = value
			End Set
			Get
				Return m_eckvbA
			End Get
		End Property
		Public Property kzeckE As Byte
			Set(value As Byte)
				m_kzeckE = value
			End Set
			Get
				Return m_kzeckE
			End Get
		End Property
		Public Property eckvbE As Byte11X
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbE = value
			End Set
			Get
				Return m_eckvbE
			End Get
		End Property
		Public Property text As Byte20X
			Set(value As Byte20X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_text = value
			End Set
			Get
				Return m_text
			End Get
		End Property
		Public Property segm As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_segm = value
			End Set
			Get
				Return m_segm
			End Get
		End Property
		Public Property bldrunten As Byte
			Set(value As Byte)
				m_bldrunten = value
			End Set
			Get
				Return m_bldrunten
			End Get
		End Property
		Public Property kzfb As Byte
			Set(value As Byte)
				m_kzfb = value
			End Set
			Get
				Return m_kzfb
			End Get
		End Property
		Public Property fbwerte As Byte4()
			Set(value As Byte4())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Lengths must match exactly: for example, a 4-entry array is rejected with
				' ArgumentOutOfRangeException because m_fbwerte has 5. The elements are then
				' copied into the existing array, so the array keeps its identity, but as Byte4 is
				' a reference type, the element objects are shared with the caller's array.
				If m_fbwerte.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_fbwerte, value.Length)
			End Set
			Get
				' Returns the internal array itself, so a caller assigning an element changes this
				' record directly.
				Return m_fbwerte
			End Get
		End Property
		Public Property iAnzNF As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_iAnzNF = value
			End Set
			Get
				Return m_iAnzNF
			End Get
		End Property
		Public Property tNF As UMnutfalzX()
			Set(value As UMnutfalzX())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Same rule as fbwerte with four entries: a wrong length throws, and the existing
				' array receives the caller's elements.
				If m_tNF.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_tNF, value.Length)
			End Set
			Get
				Return m_tNF
			End Get
		End Property
		Public Property sVarNF As Byte11X
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sVarNF = value
			End Set
			Get
				Return m_sVarNF
			End Get
		End Property

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New Framework.IO.ArchiveStream(transformation)

			Try
				' typ and the other Byte members are passed as properties, so VB writes a read
				' value back through the setter only if Utility.Deserialize takes that parameter
				' by reference.
				Utility.Deserialize(stream, typ)
				Utility.Deserialize(stream, DirectCast(idnr1, ITransformable))
				Utility.Deserialize(stream, idnr2)
				Utility.Deserialize(stream, idnr3)
				Utility.Deserialize(stream, ebvon)
				Utility.Deserialize(stream, ebbis)
				Utility.Deserialize(stream, chbyte)
				Utility.Deserialize(stream, DirectCast(breite, ITransformable))
				Utility.Deserialize(stream, kzprof)
				Utility.Deserialize(stream, DirectCast(profnr, ITransformable))
				Utility.Deserialize(stream, DirectCast(aprofnr, ITransformable))
				Utility.Deserialize(stream, kzeckA)
				Utility.Deserialize(stream, DirectCast(eckvbA, ITransformable))
				Utility.Deserialize(stream, kzeckE)
				Utility.Deserialize(stream, DirectCast(eckvbE, ITransformable))
				Utility.Deserialize(stream, DirectCast(text, ITransformable))
				Utility.Deserialize(stream, DirectCast(segm, ITransformable))
				Utility.Deserialize(stream, bldrunten)
				Utility.Deserialize(stream, kzfb)
				' By array covariance the cast yields the same array object, so whatever
				' Utility.Deserialize stores in its elements lands in m_fbwerte; storing an
				' element that is not a Byte4 would raise ArrayTypeMismatchException.
				Utility.Deserialize(stream, DirectCast(fbwerte, ITransformable()))
				Utility.Deserialize(stream, DirectCast(iAnzNF, ITransformable))
				' tNF is read right after iAnzNF and before sVarNF; moving it changes where every
				' later byte is taken from.
				Utility.Deserialize(stream, DirectCast(tNF, ITransformable()))
				Utility.Deserialize(stream, DirectCast(sVarNF, ITransformable))
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub
		Public Function Clone() As UMrahmenupdateX Implements ISimpleCloneable(Of Telbetra.Construction.Types.UMrahmenupdateX).Clone
			' The new instance's constructor has already run Utility.Initialize on its arrays, and
			' those arrays are the targets handed to Utility.Clone below.
			Dim updateX As New UMrahmenupdateX
			' Byte members copy by value, and each object member is cloned, so the copy shares
			' none of them with this record.
			updateX.typ = typ
			updateX.idnr1 = idnr1.Clone
			updateX.idnr2 = idnr2
			updateX.idnr3 = idnr3
			updateX.ebvon = ebvon
			updateX.ebbis = ebbis
			updateX.chbyte = chbyte
			updateX.breite = breite.Clone
			updateX.kzprof = kzprof
			updateX.profnr = profnr.Clone
			updateX.aprofnr = aprofnr.Clone
			updateX.kzeckA = kzeckA
			updateX.eckvbA = eckvbA.Clone
			updateX.kzeckE = kzeckE
			updateX.eckvbE = eckvbE.Clone
			updateX.text = text.Clone
			updateX.segm = segm.Clone
			updateX.bldrunten = bldrunten
			updateX.kzfb = kzfb
			Utility.Clone(fbwerte, updateX.fbwerte)
			updateX.iAnzNF = iAnzNF.Clone
			Utility.Clone(tNF, updateX.tNF)
			updateX.sVarNF = sVarNF.Clone

			Return updateX
		End Function
		''' <summary>
		''' Each term matches one Serialize write in the same order; the total sets the capacity of
		''' the stream Serialize fills.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return _
				0 + _
				Utility.SizeOf(typ) + _
				Utility.SizeOf(DirectCast(idnr1, ITransformable)) + _
				Utility.SizeOf(idnr2) + _
				Utility.SizeOf(idnr3) + _
				Utility.SizeOf(ebvon) + _
				Utility.SizeOf(ebbis) + _
				Utility.SizeOf(chbyte) + _
				Utility.SizeOf(DirectCast(breite, ITransformable)) + _
				Utility.SizeOf(kzprof) + _
				Utility.SizeOf(DirectCast(profnr, ITransformable)) + _
				Utility.SizeOf(DirectCast(aprofnr, ITransformable)) + _
				Utility.SizeOf(kzeckA) + _
				Utility.SizeOf(DirectCast(eckvbA, ITransformable)) + _
				Utility.SizeOf(kzeckE) + _
				Utility.SizeOf(DirectCast(eckvbE, ITransformable)) + _
				Utility.SizeOf(DirectCast(text, ITransformable)) + _
				Utility.SizeOf(DirectCast(segm, ITransformable)) + _
				Utility.SizeOf(bldrunten) + _
				Utility.SizeOf(kzfb) + _
				Utility.SizeOf(DirectCast(fbwerte, ITransformable())) + _
				Utility.SizeOf(DirectCast(iAnzNF, ITransformable)) + _
				Utility.SizeOf(DirectCast(tNF, ITransformable())) + _
				Utility.SizeOf(DirectCast(sVarNF, ITransformable))
		End Function
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New Framework.IO.ArchiveStream(SizeOf)
			Dim result As Byte() = Nothing

			Try
				stream.WriteBytes(Utility.Serialize(typ))
				stream.WriteBytes(Utility.Serialize(DirectCast(idnr1, ITransformable)))
				stream.WriteBytes(Utility.Serialize(idnr2))
				stream.WriteBytes(Utility.Serialize(idnr3))
				stream.WriteBytes(Utility.Serialize(ebvon))
				stream.WriteBytes(Utility.Serialize(ebbis))
				stream.WriteBytes(Utility.Serialize(chbyte))
				stream.WriteBytes(Utility.Serialize(DirectCast(breite, ITransformable)))
				stream.WriteBytes(Utility.Serialize(kzprof))
				stream.WriteBytes(Utility.Serialize(DirectCast(profnr, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(aprofnr, ITransformable)))
				stream.WriteBytes(Utility.Serialize(kzeckA))
				stream.WriteBytes(Utility.Serialize(DirectCast(eckvbA, ITransformable)))
				stream.WriteBytes(Utility.Serialize(kzeckE))
				stream.WriteBytes(Utility.Serialize(DirectCast(eckvbE, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(text, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(segm, ITransformable)))
				stream.WriteBytes(Utility.Serialize(bldrunten))
				stream.WriteBytes(Utility.Serialize(kzfb))
				stream.WriteBytes(Utility.Serialize(DirectCast(fbwerte, ITransformable())))
				stream.WriteBytes(Utility.Serialize(DirectCast(iAnzNF, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(tNF, ITransformable())))
				stream.WriteBytes(Utility.Serialize(DirectCast(sVarNF, ITransformable)))

				' result is assigned only after all 23 writes succeed; if one throws, the
				' exception leaves after the Finally block, so Nothing is never returned.
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return result
		End Function
	End Class

End Namespace
