' Holds one UMGrdProdukt record and converts it to and from a flat byte array. The record is a
' fixed set of byte-wrapper fields plus two arrays: four UMGrdScheibe entries and three UMGrdSzr
' entries. Serialize sizes an ArchiveStream with SizeOf and writes each field's Utility.Serialize
' bytes in a fixed order. Deserialize reads the fields back from an ArchiveStream in that same
' order. Clone starts from a new default instance and copies every field into it. SizeOf,
' Serialize, Deserialize and Clone must list the fields identically, because the field order is
' the byte layout.
Imports Telbetra.Construction.Tags
Imports Telbetra.Framework.Interop.Win32.Types
Imports Telbetra.Framework.Interop.Win32

Namespace Types

   Public NotInheritable Class UMGrdProdukt

      Implements ISimpleCloneable(Of UMGrdProdukt)
      Implements ITransformable


#Region "Constructors"

      ''' <summary>
      ''' Field initializers already give every scalar field a new instance, but the two arrays
      ''' start with all slots Nothing. Each array is therefore passed to Utility.Initialize here.
      ''' Clone relies on this constructor for the instance it fills.
      ''' </summary>
      Public Sub New()
         Utility.Initialize(Of UMGrdScheibe)(Me.tScheibe)
         Utility.Initialize(Of UMGrdSzr)(Me.tSzr)
      End Sub

      ''' <summary>
      ''' Builds an instance from bytes produced by Serialize. Field initializers run before this
      ''' body, so every scalar field is already a fresh instance when Deserialize reads into it.
      ''' Unlike the default constructor, it does not call Utility.Initialize, so the array contents
      ''' are whatever Deserialize leaves in them.
      ''' </summary>
      Public Sub New(ByVal transformation() As Byte)
         Me.Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' Every scalar property follows this pattern: a private field created by its initializer,
      ''' and a setter that throws ArgumentNullException on Nothing. As a result, no getter returns
      ''' Nothing. The getter hands out the stored instance itself, so a caller that changes it
      ''' changes this record.
      ''' </summary>
      Private m_sProdukt As New Byte20


      Public Property sProdukt() As Byte20
         Get
            Return Me.m_sProdukt
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sProdukt = value
         End Set
      End Property

      Private m_sLieferant As New Byte20


      Public Property sLieferant() As Byte20
         Get
            Return Me.m_sLieferant
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sLieferant = value
         End Set
      End Property

      Private m_sPermittetBy As New Byte20


      Public Property sPermittetBy() As Byte20
         Get
            Return Me.m_sPermittetBy
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sPermittetBy = value
         End Set
      End Property

      ''' <summary>
      ''' sPermittetAt is the only Byte19 field. Its serialized width is whatever Utility.SizeOf
      ''' reports for that type, so changing its type moves every field written after it.
      ''' </summary>
      Private m_sPermittetAt As New Byte19


      Public Property sPermittetAt() As Byte19
         Get
            Return Me.m_sPermittetAt
         End Get
         Set(ByVal value As Byte19)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sPermittetAt = value
         End Set
      End Property

      ''' <summary>
      ''' The b-prefixed Byte2 fields are stored, cloned and serialized exactly like the others;
      ''' nothing in this class reads their values.
      ''' </summary>
      Private m_bOutOfDate As New Byte2


      Public Property bOutOfDate() As Byte2
         Get
            Return Me.m_bOutOfDate
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bOutOfDate = value
         End Set
      End Property

      Private m_bScheibeChanged As New Byte2


      Public Property bScheibeChanged() As Byte2
         Get
            Return Me.m_bScheibeChanged
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bScheibeChanged = value
         End Set
      End Property

      Private m_bRandVbChanged As New Byte2


      Public Property bRandVbChanged() As Byte2
         Get
            Return Me.m_bRandVbChanged
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bRandVbChanged = value
         End Set
      End Property

      ''' <summary>
      ''' Declared with upper bound 3, so it holds four UMGrdScheibe slots, indexes 0 to 3. The
      ''' length stays four for the life of the instance because the setter never replaces this
      ''' array.
      ''' </summary>
      Private m_tScheibe(3) As UMGrdScheibe


      Public Property tScheibe() As UMGrdScheibe()
         Get
            ' Returns the live array, not a copy. Element assignments through it change this
            ' instance directly and are not checked by the setter.
            Return Me.m_tScheibe
         End Get
         Set(ByVal value As UMGrdScheibe())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only an array of exactly four elements is accepted. A three- or five-element array
            ' throws ArgumentOutOfRangeException before anything is copied, leaving the current
            ' contents as they were.
            If Me.m_tScheibe.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Array.Copy copies the element references into the existing array, so afterwards both
            ' arrays point to the same UMGrdScheibe objects. The field keeps its own array
            ' instance.
            Array.Copy(value, Me.m_tScheibe, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Upper bound 2 gives three UMGrdSzr slots, indexes 0 to 2, with the same fixed-length rule
      ''' as tScheibe.
      ''' </summary>
      Private m_tSzr(2) As UMGrdSzr


      Public Property tSzr() As UMGrdSzr()
         Get
            Return Me.m_tSzr
         End Get
         Set(ByVal value As UMGrdSzr())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The length must equal three; any other length throws before anything is copied.
            If Me.m_tSzr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, Me.m_tSzr, value.Length)
         End Set
      End Property

      Private m_dUg As New Byte8


      Public Property dUg() As Byte8
         Get
            Return Me.m_dUg
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dUg = value
         End Set
      End Property

      Private m_dG As New Byte8


      Public Property dG() As Byte8
         Get
            Return Me.m_dG
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dG = value
         End Set
      End Property

      Private m_dSC As New Byte8


      Public Property dSC() As Byte8
         Get
            Return Me.m_dSC
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dSC = value
         End Set
      End Property

      Private m_dTL As New Byte8


      Public Property dTL() As Byte8
         Get
            Return Me.m_dTL
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dTL = value
         End Set
      End Property

      Private m_dRL As New Byte8


      Public Property dRL() As Byte8
         Get
            Return Me.m_dRL
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dRL = value
         End Set
      End Property

      Private m_dRA As New Byte8


      Public Property dRA() As Byte8
         Get
            Return Me.m_dRA
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dRA = value
         End Set
      End Property

      Private m_dRW As New Byte8


      Public Property dRW() As Byte8
         Get
            Return Me.m_dRW
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dRW = value
         End Set
      End Property

      ''' <summary>
      ''' lWS is the only Byte4 field; like the others, its width in the byte layout is whatever
      ''' Utility.SizeOf reports for its type.
      ''' </summary>
      Private m_lWS As New Byte4


      Public Property lWS() As Byte4
         Get
            Return Me.m_lWS
         End Get
         Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_lWS = value
         End Set
      End Property

      Private m_iEigenschaften As New Byte2


      Public Property iEigenschaften() As Byte2
         Get
            Return Me.m_iEigenschaften
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_iEigenschaften = value
         End Set
      End Property

      Private m_bAbstHalterChanged As New Byte2


      Public Property bAbstHalterChanged() As Byte2
         Get
            Return Me.m_bAbstHalterChanged
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bAbstHalterChanged = value
         End Set
      End Property

      Private m_sAbstHalterKey As New Byte20


      Public Property sAbstHalterKey() As Byte20
         Get
            Return Me.m_sAbstHalterKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sAbstHalterKey = value
         End Set
      End Property

      Private m_sAbstFarbeKey As New Byte20


      Public Property sAbstFarbeKey() As Byte20
         Get
            Return Me.m_sAbstFarbeKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sAbstFarbeKey = value
         End Set
      End Property

      Private m_bSekDichtChanged As New Byte2


      Public Property bSekDichtChanged() As Byte2
         Get
            Return Me.m_bSekDichtChanged
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bSekDichtChanged = value
         End Set
      End Property

      Private m_sSekDichtKey As New Byte20


      Public Property sSekDichtKey() As Byte20
         Get
            Return Me.m_sSekDichtKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSekDichtKey = value
         End Set
      End Property

      Private m_sDichtArtKey As New Byte20


      Public Property sDichtArtKey() As Byte20
         Get
            Return Me.m_sDichtArtKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sDichtArtKey = value
         End Set
      End Property

      Private m_bDruckAusgleich As New Byte2


      Public Property bDruckAusgleich() As Byte2
         Get
            Return Me.m_bDruckAusgleich
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bDruckAusgleich = value
         End Set
      End Property


#End Region

#Region "ITransformable Properties"

      ''' <summary>
      ''' Reported through Version. Nothing in this class branches on it, so Serialize and
      ''' Deserialize always use the single layout defined by their field lists.
      ''' </summary>
      Private Const s_Version As Integer = 1


      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

#End Region

#Region "ITransformable Methods"

      ''' <summary>
      ''' Reads the fields in exactly the order Serialize writes them. Each read continues where the
      ''' previous one stopped in the shared stream, so an inserted, removed or reordered line
      ''' shifts every later field.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
         Dim stream As New Framework.IO.ArchiveStream(transformation)
         Try
            Utility.Deserialize(stream, Me.sProdukt)
            Utility.Deserialize(stream, Me.sLieferant)
            Utility.Deserialize(stream, Me.sPermittetBy)
            Utility.Deserialize(stream, Me.sPermittetAt)
            Utility.Deserialize(stream, Me.bOutOfDate)
            Utility.Deserialize(stream, Me.bScheibeChanged)
            Utility.Deserialize(stream, Me.bRandVbChanged)
            ' The two arrays sit in the middle of the layout, after bRandVbChanged and before dUg,
            ' matching their position in Serialize and SizeOf.
            Utility.Deserialize(stream, Me.tScheibe)
            Utility.Deserialize(stream, Me.tSzr)
            Utility.Deserialize(stream, Me.dUg)
            Utility.Deserialize(stream, Me.dG)
            Utility.Deserialize(stream, Me.dSC)
            Utility.Deserialize(stream, Me.dTL)
            Utility.Deserialize(stream, Me.dRL)
            Utility.Deserialize(stream, Me.dRA)
            Utility.Deserialize(stream, Me.dRW)
            Utility.Deserialize(stream, Me.lWS)
            Utility.Deserialize(stream, Me.iEigenschaften)
            Utility.Deserialize(stream, Me.bAbstHalterChanged)
            Utility.Deserialize(stream, Me.sAbstHalterKey)
            Utility.Deserialize(stream, Me.sAbstFarbeKey)
            Utility.Deserialize(stream, Me.bSekDichtChanged)
            Utility.Deserialize(stream, Me.sSekDichtKey)
            Utility.Deserialize(stream, Me.sDichtArtKey)
            Utility.Deserialize(stream, Me.bDruckAusgleich)
         Finally
            ' Runs whether or not a read throws, so the stream is flushed and closed on failure
            ' too. The exception still propagates, and fields read before the failure keep their
            ' new values.
            stream.Flush()
            stream.Close()
         End Try
      End Sub


      ''' <summary>
      ''' Produces an independent record: each scalar field is replaced by the result of its own
      ''' Clone. Utility.Clone copies each array into the matching array that the new instance
      ''' already owns.
      ''' </summary>
      Public Function Clone() As UMGrdProdukt Implements ISimpleCloneable(Of UMGrdProdukt).Clone
         ' Goes through the default constructor, so the clone's arrays have already been passed to
         ' Utility.Initialize before Utility.Clone writes into them.
         Dim tClone As New UMGrdProdukt

         ' Assigning through the setters keeps their null checks, so a Clone that returned Nothing
         ' would throw here.
         tClone.sProdukt = Me.sProdukt.Clone
         tClone.sLieferant = Me.sLieferant.Clone
         tClone.sPermittetBy = Me.sPermittetBy.Clone
         tClone.sPermittetAt = Me.sPermittetAt.Clone
         tClone.bOutOfDate = Me.bOutOfDate.Clone
         tClone.bScheibeChanged = Me.bScheibeChanged.Clone
         tClone.bRandVbChanged = Me.bRandVbChanged.Clone
         ' The source array is passed first and the clone's array second. The target is the
         ' clone's existing array because the array setters copy into the field's own array rather
         ' than replacing it.
         Utility.Clone(Of UMGrdScheibe)(Me.tScheibe, tClone.tScheibe)
         Utility.Clone(Of UMGrdSzr)(Me.tSzr, tClone.tSzr)
         tClone.dUg = Me.dUg.Clone
         tClone.dG = Me.dG.Clone
         tClone.dSC = Me.dSC.Clone
         tClone.dTL = Me.dTL.Clone
         tClone.dRL = Me.dRL.Clone
         tClone.dRA = Me.dRA.Clone
         tClone.dRW = Me.dRW.Clone
         tClone.lWS = Me.lWS.Clone
         tClone.iEigenschaften = Me.iEigenschaften.Clone
         tClone.bAbstHalterChanged = Me.bAbstHalterChanged.Clone
         tClone.sAbstHalterKey = Me.sAbstHalterKey.Clone
         tClone.sAbstFarbeKey = Me.sAbstFarbeKey.Clone
         tClone.bSekDichtChanged = Me.bSekDichtChanged.Clone
         tClone.sSekDichtKey = Me.sSekDichtKey.Clone
         tClone.sDichtArtKey = Me.sDichtArtKey.Clone
         tClone.bDruckAusgleich = Me.bDruckAusgleich.Clone

         Return tClone
      End Function


      ''' <summary>
      ''' Predicts the byte length of Serialize's output as the sum of Utility.SizeOf over the same
      ''' fields in the same order; Serialize uses it as the initial size of its stream. The leading
      ''' 0 lets every field line start with +. The last term reads m_bDruckAusgleich directly,
      ''' which gives the same result because that getter returns the same field.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Return 0 _
            + Utility.SizeOf(Me.sProdukt) _
            + Utility.SizeOf(Me.sLieferant) _
            + Utility.SizeOf(Me.sPermittetBy) _
            + Utility.SizeOf(Me.sPermittetAt) _
            + Utility.SizeOf(Me.bOutOfDate) _
            + Utility.SizeOf(Me.bScheibeChanged) _
            + Utility.SizeOf(Me.bRandVbChanged) _
            + Utility.SizeOf(Me.tScheibe) _
            + Utility.SizeOf(Me.tSzr) _
            + Utility.SizeOf(Me.dUg) _
            + Utility.SizeOf(Me.dG) _
            + Utility.SizeOf(Me.dSC) _
            + Utility.SizeOf(Me.dTL) _
            + Utility.SizeOf(Me.dRL) _
            + Utility.SizeOf(Me.dRA) _
            + Utility.SizeOf(Me.dRW) _
            + Utility.SizeOf(Me.lWS) _
            + Utility.SizeOf(Me.iEigenschaften) _
            + Utility.SizeOf(Me.bAbstHalterChanged) _
            + Utility.SizeOf(Me.sAbstHalterKey) _
            + Utility.SizeOf(Me.sAbstFarbeKey) _
            + Utility.SizeOf(Me.bSekDichtChanged) _
            + Utility.SizeOf(Me.sSekDichtKey) _
            + Utility.SizeOf(Me.sDichtArtKey) _
            + Utility.SizeOf(Me.m_bDruckAusgleich)
      End Function


      ''' <summary>
      ''' Writes Utility.Serialize of each field to an ArchiveStream presized with SizeOf, in the
      ''' order Deserialize reads them. Returns the stream contents as the byte array that
      ''' Deserialize and the byte-array constructor take.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim tstream As New Framework.IO.ArchiveStream(Me.SizeOf)
         ' Assigned only after every write succeeds. If a write throws, the exception leaves the
         ' method before the Return is reached.
         Dim transformation() As Byte = Nothing

         Try
            tstream.WriteBytes(Utility.Serialize(Me.sProdukt))
            tstream.WriteBytes(Utility.Serialize(Me.sLieferant))
            tstream.WriteBytes(Utility.Serialize(Me.sPermittetBy))
            tstream.WriteBytes(Utility.Serialize(Me.sPermittetAt))
            tstream.WriteBytes(Utility.Serialize(Me.bOutOfDate))
            tstream.WriteBytes(Utility.Serialize(Me.bScheibeChanged))
            tstream.WriteBytes(Utility.Serialize(Me.bRandVbChanged))
            tstream.WriteBytes(Utility.Serialize(Me.tScheibe))
            tstream.WriteBytes(Utility.Serialize(Me.tSzr))
            tstream.WriteBytes(Utility.Serialize(Me.dUg))
            tstream.WriteBytes(Utility.Serialize(Me.dG))
            tstream.WriteBytes(Utility.Serialize(Me.dSC))
            tstream.WriteBytes(Utility.Serialize(Me.dTL))
            tstream.WriteBytes(Utility.Serialize(Me.dRL))
            tstream.WriteBytes(Utility.Serialize(Me.dRA))
            tstream.WriteBytes(Utility.Serialize(Me.dRW))
            tstream.WriteBytes(Utility.Serialize(Me.lWS))
            tstream.WriteBytes(Utility.Serialize(Me.iEigenschaften))
            tstream.WriteBytes(Utility.Serialize(Me.bAbstHalterChanged))
            tstream.WriteBytes(Utility.Serialize(Me.sAbstHalterKey))
            tstream.WriteBytes(Utility.Serialize(Me.sAbstFarbeKey))
            tstream.WriteBytes(Utility.Serialize(Me.bSekDichtChanged))
            tstream.WriteBytes(Utility.Serialize(Me.sSekDichtKey))
            tstream.WriteBytes(Utility.Serialize(Me.sDichtArtKey))
            tstream.WriteBytes(Utility.Serialize(Me.bDruckAusgleich))

            ' Taken inside the Try, before the Finally flushes and closes the stream.
            transformation = tstream.ToArray
         Finally
            tstream.Flush()
            tstream.Close()
         End Try

         Return transformation
      End Function

#End Region

   End Class

End Namespace
