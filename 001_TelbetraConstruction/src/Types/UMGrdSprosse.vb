' Holds one UMGrdSprosse record and converts it to and from a flat byte array. The record has
' Byte2 flags, Byte20 and Byte100 fields, a two-by-three Byte2 array iRGB and a two-element Byte20
' array sRal. SizeOf, Serialize and Deserialize walk the same thirteen fields in the same order,
' and that order is the byte layout. A field that is added or moved must therefore change all
' three, plus Clone. Clone builds a new default instance, whose arrays have been through
' Utility.Initialize, and copies each field into it.
Imports Telbetra.Construction.Tags
Imports Telbetra.Framework.Interop.Win32.Types
Imports Telbetra.Framework.Interop.Win32

Namespace Types

   Public NotInheritable Class UMGrdSprosse

      Implements ISimpleCloneable(Of UMGrdSprosse)
      Implements ITransformable


#Region "Constructors"

      ''' <summary>
      ''' Byte2 and Byte20 are reference types (their setters test Is Nothing), so both arrays start
      ''' with every slot Nothing. Both arrays are handed to Utility.Initialize before the instance
      ''' is used. The other fields are already created by their initializers.
      ''' </summary>
      Public Sub New()
         Utility.Initialize(Of Byte2)(Me.iRGB)
         Utility.Initialize(Of Byte20)(Me.sRal)
      End Sub

      ''' <summary>
      ''' Rebuilds a record from Serialize output. Unlike the default constructor, it skips
      ''' Utility.Initialize, leaving the array contents to Deserialize.
      ''' </summary>
      Public Sub New(ByVal transformation() As Byte)
         Me.Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' Every scalar property shares this shape: a field created by its initializer, and a setter
      ''' that throws ArgumentNullException for Nothing, so no getter returns Nothing. The getter
      ''' returns the stored instance itself, not a copy.
      ''' </summary>
      Private m_bNehmeProfil As New Byte2


      Public Property bNehmeProfil() As Byte2
         Get
            Return Me.m_bNehmeProfil
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bNehmeProfil = value
         End Set
      End Property

      Private m_bNehmeAbsthalterFarbe As New Byte2


      Public Property bNehmeAbsthalterFarbe() As Byte2
         Get
            Return Me.m_bNehmeAbsthalterFarbe
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bNehmeAbsthalterFarbe = value
         End Set
      End Property

      Private m_sKey As New Byte20


      Public Property sKey() As Byte20
         Get
            Return Me.m_sKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sKey = value
         End Set
      End Property

      Private m_sBem As New Byte100


      Public Property sBem() As Byte100
         Get
            Return Me.m_sBem
         End Get
         Set(ByVal value As Byte100)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sBem = value
         End Set
      End Property

      Private m_bFarbeChanged As New Byte2


      Public Property bFarbeChanged() As Byte2
         Get
            Return Me.m_bFarbeChanged
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bFarbeChanged = value
         End Set
      End Property

      ''' <summary>
      ''' Bounds (1, 2) give a rectangular 2 by 3 array: six Byte2 slots addressed iRGB(0 to 1, 0 to
      ''' 2).
      ''' </summary>
      Private m_iRGB(1, 2) As Byte2


      Public Property iRGB() As Byte2(,)
         Get
            ' Returns the live array, so writing iRGB(r, c) through it changes this record without
            ' going through the setter.
            Return Me.m_iRGB
         End Get
         Set(ByVal value As Byte2(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Length of a rectangular array is its total element count. A 2 by 3 source gives 6
            ' and passes; a 2 by 2 source gives 4 and throws ArgumentOutOfRangeException before
            ' any copying.
            If Me.m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' For a matching 2 by 3 source, Array.Copy walks both arrays in row-major order, so
            ' value(1, 0) lands in slot (1, 0). The copied elements are references shared with
            ' value, while the field keeps its own array.
            Array.Copy(value, Me.m_iRGB, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Upper bound 1 gives two Byte20 slots, indexes 0 and 1. The setter accepts only a
      ''' two-element array and copies it into this one.
      ''' </summary>
      Private m_sRal(1) As Byte20


      Public Property sRal() As Byte20()
         Get
            Return Me.m_sRal
         End Get
         Set(ByVal value As Byte20())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Me.m_sRal.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, Me.m_sRal, value.Length)
         End Set
      End Property

      Private m_sFarbeBez As New Byte100


      Public Property sFarbeBez() As Byte100
         Get
            Return Me.m_sFarbeBez
         End Get
         Set(ByVal value As Byte100)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sFarbeBez = value
         End Set
      End Property

      Private m_sSystemKey As New Byte20


      Public Property sSystemKey() As Byte20
         Get
            Return Me.m_sSystemKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSystemKey = value
         End Set
      End Property

      Private m_sSystemFarbeKey As New Byte20


      Public Property sSystemFarbeKey() As Byte20
         Get
            Return Me.m_sSystemFarbeKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSystemFarbeKey = value
         End Set
      End Property

      Private m_sSystemLageKey As New Byte20


      Public Property sSystemLageKey() As Byte20
         Get
            Return Me.m_sSystemLageKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSystemLageKey = value
         End Set
      End Property

      Private m_sSystemFarbeAussenKey As New Byte20


      Public Property sSystemFarbeAussenKey() As Byte20
         Get
            Return Me.m_sSystemFarbeAussenKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSystemFarbeAussenKey = value
         End Set
      End Property

      Private m_sSystemFarbeInnenKey As New Byte20


      Public Property sSystemFarbeInnenKey() As Byte20
         Get
            Return Me.m_sSystemFarbeInnenKey
         End Get
         Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sSystemFarbeInnenKey = value
         End Set
      End Property


#End Region

#Region "ITransformable Properties"

      Private Const s_Version As Integer = 1


      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

#End Region

#Region "ITransformable Methods"

      ''' <summary>
      ''' Reads the thirteen fields in Serialize's order, with iRGB and sRal sixth and seventh,
      ''' between bFarbeChanged and sFarbeBez. Each read continues at the stream position the
      ''' previous one left, so one misplaced line shifts every later field.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
         Dim stream As New Framework.IO.ArchiveStream(transformation)
         Try
            Utility.Deserialize(stream, Me.bNehmeProfil)
            Utility.Deserialize(stream, Me.bNehmeAbsthalterFarbe)
            Utility.Deserialize(stream, Me.sKey)
            Utility.Deserialize(stream, Me.sBem)
            Utility.Deserialize(stream, Me.bFarbeChanged)
            Utility.Deserialize(stream, Me.iRGB)
            Utility.Deserialize(stream, Me.sRal)
            Utility.Deserialize(stream, Me.sFarbeBez)
            Utility.Deserialize(stream, Me.sSystemKey)
            Utility.Deserialize(stream, Me.sSystemFarbeKey)
            Utility.Deserialize(stream, Me.sSystemLageKey)
            Utility.Deserialize(stream, Me.sSystemFarbeAussenKey)
            Utility.Deserialize(stream, Me.sSystemFarbeInnenKey)
         Finally
            ' Flush and Close run even if a read throws. The exception still propagates, and
            ' fields already read keep their new values.
            stream.Flush()
            stream.Close()
         End Try
      End Sub


      ''' <summary>
      ''' Uses the default constructor first, so the clone's arrays are initialized. The scalar
      ''' fields then receive their own Clone through the null-checking setters.
      ''' </summary>
      Public Function Clone() As UMGrdSprosse Implements ISimpleCloneable(Of UMGrdSprosse).Clone
         Dim tClone As New UMGrdSprosse

         tClone.bNehmeProfil = Me.bNehmeProfil.Clone
         tClone.bNehmeAbsthalterFarbe = Me.bNehmeAbsthalterFarbe.Clone
         tClone.sKey = Me.sKey.Clone
         tClone.sBem = Me.sBem.Clone
         tClone.bFarbeChanged = Me.bFarbeChanged.Clone
         ' Utility.Clone takes this instance's array as the source and the clone's existing array
         ' as the target, because the array setters keep the original array instances.
         Utility.Clone(Of Byte2)(Me.iRGB, tClone.iRGB)
         Utility.Clone(Of Byte20)(Me.sRal, tClone.sRal)
         tClone.sFarbeBez = Me.sFarbeBez.Clone
         tClone.sSystemKey = Me.sSystemKey.Clone
         tClone.sSystemFarbeKey = Me.sSystemFarbeKey.Clone
         tClone.sSystemLageKey = Me.sSystemLageKey.Clone
         tClone.sSystemFarbeAussenKey = Me.sSystemFarbeAussenKey.Clone
         tClone.sSystemFarbeInnenKey = Me.sSystemFarbeInnenKey.Clone

         Return tClone
      End Function


      ''' <summary>
      ''' Returns the sum of Utility.SizeOf over the same thirteen fields, in Serialize's order.
      ''' Serialize uses this sum to size its stream, so a field counted here must also be written
      ''' there.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Return 0 _
            + Utility.SizeOf(Me.bNehmeProfil) _
            + Utility.SizeOf(Me.bNehmeAbsthalterFarbe) _
            + Utility.SizeOf(Me.sKey) _
            + Utility.SizeOf(Me.sBem) _
            + Utility.SizeOf(Me.bFarbeChanged) _
            + Utility.SizeOf(Me.iRGB) _
            + Utility.SizeOf(Me.sRal) _
            + Utility.SizeOf(Me.sFarbeBez) _
            + Utility.SizeOf(Me.sSystemKey) _
            + Utility.SizeOf(Me.sSystemFarbeKey) _
            + Utility.SizeOf(Me.sSystemLageKey) _
            + Utility.SizeOf(Me.sSystemFarbeAussenKey) _
            + Utility.SizeOf(Me.sSystemFarbeInnenKey)
      End Function


      ''' <summary>
      ''' Writes each field's Utility.Serialize bytes to a stream sized by SizeOf and returns the
      ''' stream contents, taken before the Finally closes it. If a write throws, the exception
      ''' leaves before the Return.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim tstream As New Framework.IO.ArchiveStream(Me.SizeOf)
         Dim transformation() As Byte = Nothing

         Try
            tstream.WriteBytes(Utility.Serialize(Me.bNehmeProfil))
            tstream.WriteBytes(Utility.Serialize(Me.bNehmeAbsthalterFarbe))
            tstream.WriteBytes(Utility.Serialize(Me.sKey))
            tstream.WriteBytes(Utility.Serialize(Me.sBem))
            tstream.WriteBytes(Utility.Serialize(Me.bFarbeChanged))
            tstream.WriteBytes(Utility.Serialize(Me.iRGB))
            tstream.WriteBytes(Utility.Serialize(Me.sRal))
            tstream.WriteBytes(Utility.Serialize(Me.sFarbeBez))
            tstream.WriteBytes(Utility.Serialize(Me.sSystemKey))
            tstream.WriteBytes(Utility.Serialize(Me.sSystemFarbeKey))
            tstream.WriteBytes(Utility.Serialize(Me.sSystemLageKey))
            tstream.WriteBytes(Utility.Serialize(Me.sSystemFarbeAussenKey))
            tstream.WriteBytes(Utility.Serialize(Me.sSystemFarbeInnenKey))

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
