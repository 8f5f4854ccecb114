Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Util

Namespace Types

   ''' <summary>
   ''' Datensatz für die Definition eines Anschlusses.
   ''' </summary>
   Public NotInheritable Class Tpfostenanschluss
      Implements ISimpleCloneable(Of Tpfostenanschluss), ITransformable

      Private m_snr As Short
      ''' <summary>
      ''' The Char fields start as Chr(0) in a new record. That value is copied and written as is if
      ''' they are never set.
      ''' </summary>
      Private m_lgrz As Char
      Private m_rgrz As Char

      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Deserializations-Konstruktor
      ''' </summary>
      ''' <param name="transformation">[in] Datenreihe, die den Datensatz enthält.</param>
      Public Sub New(transformation As Byte())
         ' Overwrites the defaults with snr, lgrz and rgrz, read in that order.
         Deserialize(transformation)
      End Sub

      Public Property snr As Short
         Get
            Return m_snr
         End Get
         Set(value As Short)
            m_snr = value
         End Set
      End Property

      Public Property lgrz As Char
         Get
            Return m_lgrz
         End Get
         Set(value As Char)
            m_lgrz = value
         End Set
      End Property

      Public Property rgrz As Char
         Get
            Return m_rgrz
         End Get
         Set(value As Char)
            m_rgrz = value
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
            ' The order snr, lgrz, rgrz is the stored layout and must match Serialize and SizeOf.
            ' This record is also reached through Tpfostensuchkriterien, which hands its such
            ' array to Utility as ITransformable().
            Utility.Deserialize(stream, snr)
            Utility.Deserialize(stream, lgrz)
            Utility.Deserialize(stream, rgrz)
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
      Public Function Clone() As Tpfostenanschluss Implements ISimpleCloneable(Of Tpfostenanschluss).Clone
         ' All three fields are value types, so the copy shares nothing with the original.
         Return New Tpfostenanschluss() With {
            .snr = snr, .lgrz = lgrz, .rgrz = rgrz
         }
      End Function

      ''' <summary>
      ''' Ermittelt die benötigte Anzahl an Bytes für die Serialisierung des Objektes.
      ''' </summary>
      ''' <returns>Die benötigte Anzahl an Bytes.</returns>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' Must count the same three fields that Serialize writes. A field added to only one of
         ' them breaks the size passed to the stream.
         Return 0 + Utility.SizeOf(snr) + Utility.SizeOf(lgrz) + Utility.SizeOf(rgrz)
      End Function

      ''' <summary>
      ''' Serialisiert den Datensatz.
      ''' </summary>
      ''' <returns>Eine Datenreihe als Abbild des Datensatzes.</returns>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         With New ArchiveStream(SizeOf())
            Dim ret As Byte() = Nothing
            Try
               .WriteBytes(Utility.Serialize(snr))
               .WriteBytes(Utility.Serialize(lgrz))
               .WriteBytes(Utility.Serialize(rgrz))
               ret = .ToArray()
            Finally
               .Flush()
               .Close()
            End Try
            ' Reached only when all three writes succeeded.
            Return ret
         End With
      End Function
   End Class
End Namespace
