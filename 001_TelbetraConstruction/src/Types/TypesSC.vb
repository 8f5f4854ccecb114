' Three fixed-layout records are converted to and from byte arrays through ITransformable.
' UMecksatz and UMecksatzX each hold three Byte2 values followed by an eight-slot array of
' UMeckseite or UMeckseiteX entries, and UMeckseite holds one Byte2 among four single bytes. In
' each class, the member order in Deserialize, SizeOf and Serialize is the byte layout, so the
' three must list members in the same sequence and change together. Serialize sizes its
' ArchiveStream from SizeOf before appending each member's bytes. Clone builds a new instance and
' clones the Byte2 members, handing arrays to Utility.Clone.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Construction.Types

Namespace Types

#Region "UMecksatz:"
#Region "the detail class:"
  ''' <summary>
  ''' Holds three Byte2 values and eight UMeckseite entries. The parameterless constructor prepares
  ''' the entries through Utility.Initialize, while the byte constructor fills every member from a
  ''' serialized buffer.
  ''' </summary>
  Public NotInheritable Class UMecksatz
    Implements ISimpleCloneable(Of UMecksatz), ITransformable

#Region "Fields:"

    ' == fields ==
    Private m_ax As New Byte2
    Private m_ay As New Byte2
    Private m_anz As New Byte2
    ''' <summary>
    ''' Eckenkontakte: immer 8 (alle 4 Ecken, jede Ecke hat Zu- oder Nachrauboption)
    ''' Ein gelber Folgesatz kann weniger als 16 haben fehlende Sätze sind '00'. Dieser Definition des gelben Folgesatzes folgt auch die
    ''' Hubstationsverbundmaschine; steht die HWM auf stirnseitige Bearbeitung, muss die Stirnseite (SINTO) vom Arbeitsgang THR der HWM 
    ''' erbracht sein und muss deswegen trotzdem aufgeführt werden.
    ''' ==> fixe Datenmenge: für jede ecke ein 2*Byte = 2 * 8 = 16 Byte
    ''' </summary>
    Private m_zutr(7) As UMeckseite    ' eckenkontakte (8, Eckenkontakte: 'gelber Satz')

#End Region

    'See: UMecksatz - die Auftragdetails:

#Region "Constructors:"

    ' == constructors ==
    Public Sub New()
      ' The zutr getter returns the live m_zutr array, so whatever Utility.Initialize places in
      ' the eight slots stays in this instance. Clone relies on this to get a prepared target
      ' array.
      Utility.Initialize(Me.zutr)
    End Sub
    ''' <summary>
    ''' Field initializers have already given ax, ay and anz fresh Byte2 objects before Deserialize
    ''' replaces their contents from the buffer.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)

      Me.Deserialize(transformation)

    End Sub

#End Region

#Region "Properties:"

    Public Property ax() As Byte2
      Get
        Return m_ax
      End Get
      Set(ByVal value As Byte2)
        ' Nothing is refused because SizeOf, Serialize and Clone call members on these values
        ' without checking them first.
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_ax = value
      End Set
    End Property
    Public Property ay() As Byte2
      Get
        Return m_ay
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_ay = value
      End Set
    End Property
    Public Property anz() As Byte2
      Get
        Return m_anz
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_anz = value
      End Set
    End Property
    ''' <summary>
    ''' The getter hands out the internal array itself, so callers can change entries in place. The
    ''' setter keeps that same array object and only copies entries into it.
    ''' </summary>
    Public Property zutr() As UMeckseite()
      Get
        Return m_zutr
      End Get
      Set(ByVal value() As UMeckseite)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        ' The length stays at eight, fixed by the declaration m_zutr(7). An array of seven or nine
        ' entries throws before anything is copied, leaving the current entries untouched.
        If m_zutr.Length <> value.Length Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        ' Array.Copy copies element references, so after this assignment the record and the
        ' caller's array point at the same UMeckseite objects.
        Array.Copy(value, m_zutr, value.Length)
      End Set
    End Property

#End Region

#Region "ITransformable:"

    ''' <summary>
    ''' The version is only reported through Version. Serialize does not write it into the bytes,
    ''' and Deserialize does not read or check it.
    ''' </summary>
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return UMecksatz.s_Version
      End Get
    End Property
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      ' Reads the whole buffer as one window. A Nothing buffer fails here on Length with a
      ' NullReferenceException, before any member changes.
      Me.Deserialize(transformation, 0, transformation.Length)

    End Sub
    Public Sub Deserialize(ByVal transformation() As Byte, ByVal index As Integer, ByVal length As Integer)
      ' The stream is opened over the index and length window of the buffer, so this overload can
      ' read the record out of a larger byte array without copying it first.
      Dim archiveStream As New ArchiveStream(transformation, index, length)
      Try
        ' Members are read in the order Serialize writes them. If a read throws midway, members
        ' read before the failure keep their new values, and the Finally block still flushes and
        ' closes the stream.
        Utility.Deserialize(archiveStream, Me.ax)
        Utility.Deserialize(archiveStream, Me.ay)
        Utility.Deserialize(archiveStream, Me.anz)

        Utility.Deserialize(archiveStream, Me.zutr)
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
    End Sub
    ''' <summary>
    ''' The new instance starts with its own initialized eight-slot array. Utility.Clone then works
    ''' from this array into that one, so the copy and the original do not share an array object.
    ''' </summary>
    Public Function Clone() As UMecksatz Implements ISimpleCloneable(Of UMecksatz).Clone
      Dim copy As New UMecksatz
      copy.ax = Me.ax.Clone
      copy.ay = Me.ay.Clone
      copy.anz = Me.anz.Clone

      Utility.Clone(Me.zutr, copy.zutr)

      Return copy
    End Function
    ''' <summary>
    ''' Sums the serialized size of each member, starting from 0 so every member term has the same
    ''' form. Serialize uses the total to size its stream before writing.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return _
        0 _
        + Utility.SizeOf(Me.ax) _
        + Utility.SizeOf(Me.ay) _
        + Utility.SizeOf(Me.anz) _
        + Utility.SizeOf(Me.zutr)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The capacity comes from SizeOf, so the sizes counted there must match what the
      ' Utility.Serialize calls below produce.
      Dim archiveStream As New ArchiveStream(Me.SizeOf)
      Dim transformation() As Byte = Nothing
      Try
        archiveStream.WriteBytes(Utility.Serialize(Me.ax))
        archiveStream.WriteBytes(Utility.Serialize(Me.ay))
        archiveStream.WriteBytes(Utility.Serialize(Me.anz))

        archiveStream.WriteBytes(Utility.Serialize(Me.zutr))

        ' The result is taken only after all four members are written. If a write throws, the
        ' exception leaves after the Finally block and the Return is never reached.
        transformation = archiveStream.ToArray
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
#End Region
#End Region

#Region "UMecksatzX:"
#Region "the detail class:"
  ''' <summary>
  ''' Same three Byte2 members, eight-slot array and byte layout as UMecksatz, but with UMeckseiteX
  ''' entries. Unlike UMecksatz, Deserialize here has no overload for a window inside a larger
  ''' buffer.
  ''' </summary>
  Public NotInheritable Class UMecksatzX
    Implements ISimpleCloneable(Of UMecksatzX), ITransformable

#Region "Fields:"

    ' == fields ==
    Private m_ax As New Byte2
    Private m_ay As New Byte2
    Private m_anz As New Byte2
    ''' <summary>
    ''' Eckenkontakte: immer 8 (alle 4 Ecken, jede Ecke hat Zu- oder Nachrauboption)
    ''' Ein gelber Folgesatz kann weniger als 16 haben fehlende Sätze sind '00'. Dieser Definition des gelben Folgesatzes folgt auch die
    ''' Hubstationsverbundmaschine; steht die HWM auf stirnseitige Bearbeitung, muss die Stirnseite (SINTO) vom Arbeitsgang THR der HWM 
    ''' erbracht sein und muss deswegen trotzdem aufgeführt werden.
    ''' ==> fixe Datenmenge: für jede ecke ein 2*Byte = 2 * 8 = 16 Byte
    ''' </summary>
    Private m_zutr(7) As UMeckseiteX    ' eckenkontakte (8, Eckenkontakte: 'gelber Satz')

#End Region

    'See: UMecksatzX - die Auftragdetails:

#Region "Constructors:"

    ' == constructors ==
    Public Sub New()
      ' Prepares the eight UMeckseiteX slots in place, as in UMecksatz, so Clone and Serialize
      ' find entries to work on.
      Utility.Initialize(Me.zutr)
    End Sub
    Public Sub New(ByVal transformation() As Byte)

      Me.Deserialize(transformation)

    End Sub

#End Region

#Region "Properties:"

    Public Property ax() As Byte2
      Get
        Return m_ax
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_ax = value
      End Set
    End Property
    Public Property ay() As Byte2
      Get
        Return m_ay
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_ay = value
      End Set
    End Property
    Public Property anz() As Byte2
      Get
        Return m_anz
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_anz = value
      End Set
    End Property
    Public Property zutr() As UMeckseiteX()
      Get
        Return m_zutr
      End Get
      Set(ByVal value() As UMeckseiteX)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        ' The eight-entry length from m_zutr(7) is kept. A wrong-length array throws and leaves
        ' the current entries as they were.
        If m_zutr.Length <> value.Length Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        Array.Copy(value, m_zutr, value.Length)
      End Set
    End Property

#End Region

#Region "ITransformable:"

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return UMecksatzX.s_Version
      End Get
    End Property
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      ' The stream is opened over the whole buffer from its start, so the record must begin at
      ' byte 0 of the array passed in.
      Dim archiveStream As New ArchiveStream(transformation)
      Try
        ' Members are read in the order Serialize writes them. A failure midway leaves the earlier
        ' members already replaced, but the stream is still closed.
        Utility.Deserialize(archiveStream, Me.ax)
        Utility.Deserialize(archiveStream, Me.ay)
        Utility.Deserialize(archiveStream, Me.anz)

        Utility.Deserialize(archiveStream, Me.zutr)
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
    End Sub
    Public Function Clone() As UMecksatzX Implements ISimpleCloneable(Of UMecksatzX).Clone
      Dim copy As New UMecksatzX
      copy.ax = Me.ax.Clone
      copy.ay = Me.ay.Clone
      copy.anz = Me.anz.Clone

      ' Fills the copy's own array, created by its constructor, so the array object is not shared
      ' with the original.
      Utility.Clone(Me.zutr, copy.zutr)

      Return copy
    End Function
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return _
        0 _
        + Utility.SizeOf(Me.ax) _
        + Utility.SizeOf(Me.ay) _
        + Utility.SizeOf(Me.anz) _
        + Utility.SizeOf(Me.zutr)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The capacity comes from SizeOf, which counts the same four members in the same order as
      ' the writes below.
      Dim archiveStream As New ArchiveStream(Me.SizeOf)
      Dim transformation() As Byte = Nothing
      Try
        archiveStream.WriteBytes(Utility.Serialize(Me.ax))
        archiveStream.WriteBytes(Utility.Serialize(Me.ay))
        archiveStream.WriteBytes(Utility.Serialize(Me.anz))

        archiveStream.WriteBytes(Utility.Serialize(Me.zutr))

        transformation = archiveStream.ToArray
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
#End Region
#End Region

#Region "UMeckseite:"
#Region "the detail class:"
  ''' <summary>
  ''' The smallest record here has four single bytes and one Byte2 and no arrays, so neither
  ''' constructor needs Utility.Initialize.
  ''' </summary>
  Public NotInheritable Class UMeckseite
    Implements ISimpleCloneable(Of UMeckseite), ITransformable

#Region "private fields:"

    Private m_kenn As Byte
    Private m_nr As New Byte2  '       nummer
    Private m_vb As Byte
    Private m_zwischen As Byte
    Private m_sitz As Byte

#End Region

#Region "Constructors:"

    ' == constructors ==
    Public Sub New()
    End Sub
    Public Sub New(ByVal transformation() As Byte)

      Me.Deserialize(transformation)

    End Sub

#End Region

#Region "public properties:"

    ''' <summary>
    ''' Byte properties take any value from 0 to 255 without checks. Only nr, an object, is guarded
    ''' against Nothing.
    ''' </summary>
    Public Property kenn() As Byte
      Get
        Return m_kenn
      End Get
      Set(ByVal value As Byte)
        m_kenn = value
      End Set
    End Property
    ''' <summary>
    ''' nummer
    ''' </summary>
    Public Property nr() As Byte2
      Get
        Return m_nr
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_nr = value
      End Set
    End Property
    Public Property vb() As Byte
      Get
        Return m_vb
      End Get
      Set(ByVal value As Byte)
        m_vb = value
      End Set
    End Property
    Public Property zwischen() As Byte
      Get
        Return m_zwischen
      End Get
      Set(ByVal value As Byte)
        m_zwischen = value
      End Set
    End Property
    Public Property sitz() As Byte
      Get
        Return m_sitz
      End Get
      Set(ByVal value As Byte)
        m_sitz = value
      End Set
    End Property

#End Region

#Region "ITransformable:"

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return UMeckseite.s_Version
      End Get
    End Property
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      ' Reads kenn, nr, vb, zwischen and sitz in the order Serialize and SizeOf use. A failure
      ' partway leaves the earlier ones replaced.
      Dim archiveStream As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(archiveStream, Me.kenn)
        Utility.Deserialize(archiveStream, Me.nr)
        Utility.Deserialize(archiveStream, Me.vb)
        Utility.Deserialize(archiveStream, Me.zwischen)
        Utility.Deserialize(archiveStream, Me.sitz)
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Byte members copy by value. Only nr is cloned, so the copy gets its own Byte2 rather than
    ''' sharing the original's.
    ''' </summary>
    Public Function Clone() As UMeckseite Implements ISimpleCloneable(Of UMeckseite).Clone
      Dim copy As New UMeckseite
      copy.kenn = Me.kenn
      copy.nr = Me.nr.Clone
      copy.vb = Me.vb
      copy.zwischen = Me.zwischen
      copy.sitz = Me.sitz

      Return copy
    End Function
    ''' <summary>
    ''' Five terms, one per member, in the same order as Serialize. Serialize uses this to size its
    ''' stream.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return _
        0 _
        + Utility.SizeOf(Me.kenn) _
        + Utility.SizeOf(Me.nr) _
        + Utility.SizeOf(Me.vb) _
        + Utility.SizeOf(Me.zwischen) _
        + Utility.SizeOf(Me.sitz)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The capacity must equal the bytes written by the five calls below, which is what SizeOf
      ' counts.
      Dim archiveStream As New ArchiveStream(Me.SizeOf)
      Dim transformation() As Byte = Nothing
      Try
        archiveStream.WriteBytes(Utility.Serialize(Me.kenn))
        archiveStream.WriteBytes(Utility.Serialize(Me.nr))
        archiveStream.WriteBytes(Utility.Serialize(Me.vb))
        archiveStream.WriteBytes(Utility.Serialize(Me.zwischen))
        archiveStream.WriteBytes(Utility.Serialize(Me.sitz))

        ' Reached only after all five writes succeed. Otherwise the exception propagates after the
        ' stream is closed.
        transformation = archiveStream.ToArray
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
      Return transformation
    End Function

#End Region
  End Class
#End Region
#End Region

End Namespace
