' Holds the same named fields as UMrasterseite but with ken typed as Byte2, so all ten sub-fields
' are Byte2, plus one vorrang byte. It reads them only from a whole byte array. Deserialize,
' SizeOf and Serialize visit the fields in one fixed sequence, and that sequence is the byte
' layout, so a change must be made in all three. Setters refuse Nothing so the unguarded
' dereferences in those methods and in Clone hold, and Clone copies each sub-field rather than
' sharing it.
Namespace Types

	Public NotInheritable Class UMrasterseiteX
		Implements ITransformable
		Implements ISimpleCloneable(Of UMrasterseiteX)

		Private m_ax As New Byte2
		Private m_ay As New Byte2
		Private m_ex As New Byte2
		Private m_ey As New Byte2
		''' <summary>
		''' Byte2 here, where UMrasterseite uses Byte2S for ken; the rest of the field list matches
		''' it position for position.
		''' </summary>
		Private m_ken As New Byte2
		Private m_mpx As New Byte2
		Private m_mpy As New Byte2
		Private m_radius As New Byte2
		Private m_startwinkel As New Byte2
		Private m_endwinkel As New Byte2
		Private m_vorrang As Byte

		''' <summary>
		''' Reported through Version and never written by Serialize, so two byte arrays of this
		''' record cannot be told apart by version.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public Sub New()
		End Sub
		''' <summary>
		''' Chains straight to Deserialize; unlike UMrasterseite there is no overload for reading
		''' from an offset inside a larger array.
		''' </summary>
		Public Sub New(transformation As Byte())
			Deserialize(transformation)
		End Sub

		Property ax As Byte2
			Set(value As Byte2)
				' Each guard keeps the field non-null for SizeOf, Serialize and Clone; the given
				' instance is kept, not copied, so the caller and this record share it.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_ax = value
			End Set
			Get
				Return m_ax
			End Get
		End Property
		Property ay As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_ay = value
			End Set
			Get
				Return m_ay
			End Get
		End Property
		Property ex As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_ex = value
			End Set
			Get
				Return m_ex
			End Get
		End Property
		Property ey As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_ey = value
			End Set
			Get
				Return m_ey
			End Get
		End Property
		Property ken As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_ken = value
			End Set
			Get
				Return m_ken
			End Get
		End Property
		Property mpx As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_mpx = value
			End Set
			Get
				Return m_mpx
			End Get
		End Property
		Property mpy As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_mpy = value
			End Set
			Get
				Return m_mpy
			End Get
		End Property
		Property radius As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_radius = value
			End Set
			Get
				Return m_radius
			End Get
		End Property
		Property startwinkel As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_startwinkel = value
			End Set
			Get
				Return m_startwinkel
			End Get
		End Property
		Property endwinkel As Byte2
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_endwinkel = value
			End Set
			Get
				Return m_endwinkel
			End Get
		End Property
		Property vorrang As Byte
			Set(value As Byte)
				m_vorrang = value
			End Set
			Get
				Return m_vorrang
			End Get
		End Property

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
			' Flush and Close run in Finally even if a read fails, and sub-fields filled before
			' the failure are not reset.
			Dim stream As New Framework.IO.ArchiveStream(transformation)

			Try
				' The cast expression cannot be assigned back, so each value reaches the record
				' only by Utility.Deserialize writing into the existing instance.
				Utility.Deserialize(stream, DirectCast(ax, ITransformable))
				Utility.Deserialize(stream, DirectCast(ay, ITransformable))
				Utility.Deserialize(stream, DirectCast(ex, ITransformable))
				Utility.Deserialize(stream, DirectCast(ey, ITransformable))
				Utility.Deserialize(stream, DirectCast(ken, ITransformable))
				Utility.Deserialize(stream, DirectCast(mpx, ITransformable))
				Utility.Deserialize(stream, DirectCast(mpy, ITransformable))
				Utility.Deserialize(stream, DirectCast(radius, ITransformable))
				Utility.Deserialize(stream, DirectCast(startwinkel, ITransformable))
				Utility.Deserialize(stream, DirectCast(endwinkel, ITransformable))
				' vorrang comes last, after endwinkel, matching its place in Serialize and SizeOf.
				Utility.Deserialize(stream, vorrang)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Each sub-field's own Clone is used so the new record owns separate instances; vorrang is
		''' a Byte and copies by value.
		''' </summary>
		Public Function Clone() As UMrasterseiteX Implements ISimpleCloneable(Of Telbetra.Construction.Types.UMrasterseiteX).Clone
			Return New UMrasterseiteX _
			With { _
				.ax = ax.Clone, _
				.ay = ay.Clone, _
				.ex = ex.Clone, _
				.ey = ey.Clone, _
				.ken = ken.Clone, _
				.mpx = mpx.Clone, _
				.mpy = mpy.Clone, _
				.radius = radius.Clone, _
				.startwinkel = startwinkel.Clone, _
				.endwinkel = endwinkel.Clone, _
				.vorrang = vorrang _
			}
		End Function
		''' <summary>
		''' Must list the same fields as Serialize, since its total becomes the capacity of the
		''' stream Serialize writes into.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return _
				0 + _
				Utility.SizeOf(DirectCast(ax, ITransformable)) + _
				Utility.SizeOf(DirectCast(ay, ITransformable)) + _
				Utility.SizeOf(DirectCast(ex, ITransformable)) + _
				Utility.SizeOf(DirectCast(ey, ITransformable)) + _
				Utility.SizeOf(DirectCast(ken, ITransformable)) + _
				Utility.SizeOf(DirectCast(mpx, ITransformable)) + _
				Utility.SizeOf(DirectCast(mpy, ITransformable)) + _
				Utility.SizeOf(DirectCast(radius, ITransformable)) + _
				Utility.SizeOf(DirectCast(startwinkel, ITransformable)) + _
				Utility.SizeOf(DirectCast(endwinkel, ITransformable)) + _
				Utility.SizeOf(vorrang)
		End Function
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New Framework.IO.ArchiveStream(SizeOf)
			Dim result As Byte() = Nothing

			Try
				stream.WriteBytes(Utility.Serialize(DirectCast(ax, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(ay, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(ex, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(ey, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(ken, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(mpx, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(mpy, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(radius, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(startwinkel, ITransformable)))
				stream.WriteBytes(Utility.Serialize(DirectCast(endwinkel, ITransformable)))
				stream.WriteBytes(Utility.Serialize(vorrang))

				' Reached only when every write succeeded; a failing write propagates its
				' exception after the Finally block.
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return result
		End Function

	End Class

End Namespace
