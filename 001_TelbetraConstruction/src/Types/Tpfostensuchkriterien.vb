Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Util

Namespace Types

   ''' <summary>
   ''' Search record with kz, pnr and exactly five Tpfostenanschluss entries, which can be written
   ''' to a byte array and read back.
   ''' </summary>
   Public NotInheritable Class Tpfostensuchkriterien
      Implements ISimpleCloneable(Of Tpfostensuchkriterien), ITransformable

      Private m_kz As Char
      Private m_pnr As Short
      ''' <summary>
      ''' Five slots (upper bound 4). A new array of a class type holds Nothing in every slot. The
      ''' default constructor passes it to Utility.Initialize.
      ''' </summary>
      Private m_such As Tpfostenanschluss() = New Tpfostenanschluss(4) {}

      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
         Utility.Initialize(such)
      End Sub

      ''' <summary>
      ''' Deserializations-Konstruktor
      ''' </summary>
      ''' <param name="transformation">[in] Datenreihe, die den Datensatz enthält.</param>
      Public Sub New(transformation As Byte())
         ' Fields keep their initializers here, the slots are filled by Utility.Initialize, and
         ' then Deserialize reads kz, pnr and such in that order.
         Utility.Initialize(such)
         Deserialize(transformation)
      End Sub

      Public Property kz As Char
         Get
            Return m_kz
         End Get

         Set(value As Char)
            m_kz = value
         End Set
      End Property

      Public Property pnr As Short
         Get
            Return m_pnr
         End Get

         Set(value As Short)
            m_pnr = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property such As Tpfostenanschluss()
         Get
            ' Returns the internal array. Replacing an element through it changes this record.
            Return m_such
         End Get
         Set(value As Tpfostenanschluss())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_such.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' The length must be exactly 5. Array.Copy copies element references, so afterwards
            ' this array and the caller's array point at the same Tpfostenanschluss objects.
            Array.Copy(value, m_such, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Versionsnummer.
      ''' </summary>
      ''' <value>Die Versionsnummer.</value>
      Public ReadOnly Property Version As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      ''' <summary>
      ''' Deserialisiert eine Datenreihe.
      ''' </summary>
      ''' <param name="transformation">[in] Datenreihe als Basis für die Deserialisierung.</param>
      Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
         Dim stream As New ArchiveStream(transformation)
         Try
            Utility.Deserialize(stream, kz)
            Utility.Deserialize(stream, pnr)
            ' The cast uses array covariance: the same array object is passed, typed as
            ' ITransformable(). Storing anything other than a Tpfostenanschluss into it throws
            ' ArrayTypeMismatchException.
            Utility.Deserialize(stream, DirectCast(such, ITransformable()))
         Finally
            stream.Flush()
            ' Runs even when a read throws, and the exception still propagates.
            stream.Close()
         End Try
      End Sub

      ''' <summary>
      ''' Erzeugt eine Kopie des Objektes
      ''' </summary>
      ''' <returns>Das neue Objekt</returns>
      Public Function Clone() As Tpfostensuchkriterien Implements ISimpleCloneable(Of Tpfostensuchkriterien).Clone
         ' kz and pnr are value types. such is handed to Utility.Clone together with the clone's
         ' own array.
         Dim ret As New Tpfostensuchkriterien
         ret.kz = kz
         ret.pnr = pnr
         Utility.Clone(such, ret.such)
         Return ret
      End Function

      ''' <summary>
      ''' Ermittelt die benötigte Anzahl an Bytes für die Serialisierung des Objektes.
      ''' </summary>
      ''' <returns>Die benötigte Anzahl an Bytes.</returns>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' The order and the fields must match Serialize and Deserialize: kz, pnr, then the five
         ' such entries.
         Return 0 + Utility.SizeOf(kz) + Utility.SizeOf(pnr) + Utility.SizeOf(DirectCast(such, ITransformable()))
      End Function

      ''' <summary>
      ''' Serialisiert den Datensatz.
      ''' </summary>
      ''' <returns>Eine Datenreihe als Abbild des Datensatzes.</returns>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         With New ArchiveStream(SizeOf())
            Dim ret As Byte() = Nothing
            Try
               .WriteBytes(Utility.Serialize(kz))
               .WriteBytes(Utility.Serialize(pnr))
               ' The same covariant cast as in Deserialize, so the array is passed without being
               ' copied.
               .WriteBytes(Utility.Serialize(DirectCast(such, ITransformable())))
               ret = .ToArray()
            Finally
               .Flush()
               .Close()
            End Try
            Return ret
         End With
      End Function
   End Class
End Namespace
