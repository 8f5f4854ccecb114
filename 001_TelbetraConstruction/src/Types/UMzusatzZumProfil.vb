Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types

   ''' <summary>
   ''' <para>Zusätzliche Angaben für die Lagerverwaltung und die Arbeitsvorbereitung</para>
   ''' </summary>
   ''' <remarks>
   ''' <para>Achtung!! Die Länge von Umzusatz darf 214 Bytes nicht überschreiten, da sonst die Felder in neue Datei umkopiert werden und nicht verfügbar sind!!!</para>
   ''' <para>(wird nicht mehr benötigt - keine Werte ungleich 0 gefunden)</para>
   ''' </remarks>
   <DataContract(Name:="UMzusatzZumProfil", [Namespace]:=GatewayServices.Namespace)> _
   Public NotInheritable Class UMzusatzZumProfil
      Implements ISimpleCloneable(Of UMzusatzZumProfil)
      Implements ITransformable

#Region "Members"

      ''' <summary>
      ''' <para>Dieses Feld muss am Anfang stehen!!</para>
      ''' </summary>
      <DataMember()> _
      Private m_iWas As New Byte2
      ''' <summary>
      ''' <para>Werk Kontingentierung</para>
      ''' <remarks>
      ''' <para>Da das Feld '-1' enthalten kann, muss es als short gekappert werden, weil Byte2 keine negativen Zahlen aufnehmen kann.
      ''' </para>
      ''' </remarks>
      ''' </summary>
      <DataMember()> _
      Private m_iId(7 - 1) As Byte2
      ''' <summary>
      ''' <para>Profilart</para>
      ''' </summary>
      <DataMember()> _
      Private m_sProfArt As Byte
      ''' <summary>
      ''' <para>Strukturierungsnummer</para>
      ''' </summary>
      <DataMember()> _
      Private m_sProfNr As New Byte11
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_sFormel As New Byte100
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_yWinkel As Byte
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_yLage As Byte
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_eBreite As New Byte4
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_iLieferArt As New Byte2
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_eStaerke As New Byte4
      ''' <summary>
      ''' <para>Endung taucht hier auf! Wird mit Invarp einsortiert. Achtung! Nicht sicher. Wenn sie einem Profil zugewiesen ist!
      ''' </para>
      ''' </summary>
      <DataMember()> _
      Private m_sProfilErw As New Byte9
      ''' <summary>
      ''' <para>Profilvariante wie hier auftaucht hat mit der Variante in Uprof nichts gemeinsam. Hier ist eine Klassifizierung
      ''' gemeint. </para>
      ''' </summary>
      <DataMember()> _
      Private m_sProfilVariante As New Byte20
      ''' <summary>
      ''' <para>Keys für eigene Formate</para>
      ''' </summary>
      <DataMember()> _
      Private m_sEigenKey As New Byte20
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_iOperator As New Byte2
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_sEigenWert As New Byte20

#End Region

#Region "Construction"

      ''' <summary>
      ''' The array from the field declaration holds seven Nothing entries (declared 7 - 1, upper
      ''' bound 6) until this call fills them.
      ''' </summary>
      Public Sub New()
         Utility.Initialize(iId)
      End Sub

      Public Sub New(transformation As Byte())
         Utility.Initialize(iId)
         Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"
      ''' <summary>
      ''' <para>Dieses Feld muss am Anfang stehen!!</para>
      ''' </summary>
      Public Property iWas() As Byte2
         Get
            Return Me.m_iWas
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_iWas = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Werk Kontingentierung</para>
      ''' <remarks>
      ''' <para>Da das Feld '-1' enthalten kann, muss es als short gekappert werden, weil Byte2 keine negativen Zahlen aufnehmen kann.
      ''' </para>
      ''' </remarks>
      ''' </summary>
      Public Property iId() As Byte2()
         Get
            ' Returns the live array; writing into its slots changes this record directly.
            Return Me.m_iId
         End Get
         Set(value As Byte2())
            ' Nothing is rejected before the length check below can read value.Length.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' Length must be exactly seven. The values are copied into the existing array, so the
            ' array instance owned by this record never changes; Array.Copy copies element
            ' references, so the Byte2 objects stay shared with the caller's array.
            If (Me.m_iId.Length <> value.Length) Then
               Throw (New ArgumentOutOfRangeException("value"))
            End If
            Array.Copy(value, Me.m_iId, value.Length)
         End Set
      End Property
      ''' <summary>
      ''' <para>Profilart</para>
      ''' </summary>
      Public Property sProfArt() As Byte
         Get
            Return Me.m_sProfArt
         End Get
         Set(value As Byte)
            Me.m_sProfArt = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Strukturierungsnummer</para>
      ''' </summary>
      Public Property sProfNr() As Byte11
         Get
            Return Me.m_sProfNr
         End Get
         Set(value As Byte11)
            ' Nothing is rejected because Clone, SizeOf and Serialize call into every member
            ' without a check; the caller's instance is kept by reference.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sProfNr = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property sFormel() As Byte100
         Get
            Return Me.m_sFormel
         End Get
         Set(value As Byte100)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sFormel = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property yWinkel() As Byte
         Get
            Return Me.m_yWinkel
         End Get
         Set(value As Byte)
            Me.m_yWinkel = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property yLage() As Byte
         Get
            Return Me.m_yLage
         End Get
         Set(value As Byte)
            Me.m_yLage = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property eBreite() As Byte4
         Get
            Return Me.m_eBreite
         End Get
         Set(value As Byte4)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eBreite = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property iLieferArt() As Byte2
         Get
            Return Me.m_iLieferArt
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_iLieferArt = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property eStaerke() As Byte4
         Get
            Return Me.m_eStaerke
         End Get
         Set(value As Byte4)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eStaerke = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Endung taucht hier auf! Wird mit Invarp einsortiert. Achtung! Nicht sicher. Wenn sie einem Profil zugewiesen ist!
      ''' </para>
      ''' </summary>
      Public Property sProfilErw() As Byte9
         Get
            Return Me.m_sProfilErw
         End Get
         Set(value As Byte9)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sProfilErw = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Profilvariante wie hier auftaucht hat mit der Variante in Uprof nichts gemeinsam. Hier ist eine Klassifizierung
      ''' gemeint. </para>
      ''' </summary>
      Public Property sProfilVariante() As Byte20
         Get
            Return Me.m_sProfilVariante
         End Get
         Set(value As Byte20)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sProfilVariante = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Keys für eigene Formate</para>
      ''' </summary>
      Public Property sEigenKey() As Byte20
         Get
            Return Me.m_sEigenKey
         End Get
         Set(value As Byte20)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sEigenKey = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property iOperator() As Byte2
         Get
            Return Me.m_iOperator
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_iOperator = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property sEigenWert() As Byte20
         Get
            Return Me.m_sEigenWert
         End Get
         Set(value As Byte20)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_sEigenWert = value
         End Set
      End Property

#End Region

#Region "Version info"

      ''' <summary>
      ''' Current version of this type
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

#End Region

#Region "Serialization / Deserialization"

      ''' <summary>
      ''' Order must match Serialize and SizeOf exactly. iWas is read first, as its remark requires;
      ''' moving it or any other member shifts every later field.
      ''' </summary>
      Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
         Dim archiveStream As New ArchiveStream(transformation)
         Try
            Utility.Deserialize(archiveStream, Me.iWas)
            Utility.Deserialize(archiveStream, Me.iId)
            Utility.Deserialize(archiveStream, Me.sProfArt)
            Utility.Deserialize(archiveStream, Me.sProfNr)
            Utility.Deserialize(archiveStream, Me.sFormel)
            Utility.Deserialize(archiveStream, Me.yWinkel)
            Utility.Deserialize(archiveStream, Me.yLage)
            Utility.Deserialize(archiveStream, Me.eBreite)
            Utility.Deserialize(archiveStream, Me.iLieferArt)
            Utility.Deserialize(archiveStream, Me.eStaerke)
            Utility.Deserialize(archiveStream, Me.sProfilErw)
            Utility.Deserialize(archiveStream, Me.sProfilVariante)
            Utility.Deserialize(archiveStream, Me.sEigenKey)
            Utility.Deserialize(archiveStream, Me.iOperator)
            Utility.Deserialize(archiveStream, Me.sEigenWert)
         Finally
            ' Runs even when a read throws; members read before the failure keep their new values
            ' and the rest keep their old ones.
            archiveStream.Flush()
            archiveStream.Close()
         End Try
      End Sub

      Public Function Clone() As UMzusatzZumProfil Implements ISimpleCloneable(Of UMzusatzZumProfil).Clone
         ' result comes from the parameterless constructor, so its iId array already holds seven
         ' initialized slots as the target for Utility.Clone.
         Dim result As New UMzusatzZumProfil

         ' Reference members are replaced by their Clone through the setters, which reject
         ' Nothing; the Byte members are copied by value.
         result.iWas = Me.iWas.Clone
         Utility.Clone(Me.iId, result.iId)
         result.sProfArt = Me.sProfArt
         result.sProfNr = Me.sProfNr.Clone
         result.sFormel = Me.sFormel.Clone
         result.yWinkel = Me.yWinkel
         result.yLage = Me.yLage
         result.eBreite = Me.eBreite.Clone
         result.iLieferArt = Me.iLieferArt.Clone
         result.eStaerke = Me.eStaerke.Clone
         result.sProfilErw = Me.sProfilErw.Clone
         result.sProfilVariante = Me.sProfilVariante.Clone
         result.sEigenKey = Me.sEigenKey.Clone
         result.iOperator = Me.iOperator.Clone
         result.sEigenWert = Me.sEigenWert.Clone

         Return result
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' Sum of all member sizes, iId included. Per the class remarks the record must not exceed
         ' 214 bytes, so check this total when adding or widening a member.
         Return 0 + Utility.SizeOf(Me.iWas) + Utility.SizeOf(Me.iId) + Utility.SizeOf(Me.sProfArt) + Utility.SizeOf(Me.sProfNr) + Utility.SizeOf(Me.sFormel) + Utility.SizeOf(Me.yWinkel) + Utility.SizeOf(Me.yLage) + Utility.SizeOf(Me.eBreite) + Utility.SizeOf(Me.iLieferArt) + Utility.SizeOf(Me.eStaerke) + Utility.SizeOf(Me.sProfilErw) + Utility.SizeOf(Me.sProfilVariante) + Utility.SizeOf(Me.sEigenKey) + Utility.SizeOf(Me.iOperator) + Utility.SizeOf(Me.sEigenWert)
      End Function

      ''' <summary>
      ''' Same order as Deserialize with iWas first; no header or Version is written.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' Presized from SizeOf so the buffer matches the fixed layout.
         Dim archiveStream As New ArchiveStream(Me.SizeOf())
         Dim transformation() As Byte = Nothing
         Try
            archiveStream.WriteBytes(Utility.Serialize(Me.iWas))
            archiveStream.WriteBytes(Utility.Serialize(Me.iId))
            archiveStream.WriteBytes(Utility.Serialize(Me.sProfArt))
            archiveStream.WriteBytes(Utility.Serialize(Me.sProfNr))
            archiveStream.WriteBytes(Utility.Serialize(Me.sFormel))
            archiveStream.WriteBytes(Utility.Serialize(Me.yWinkel))
            archiveStream.WriteBytes(Utility.Serialize(Me.yLage))
            archiveStream.WriteBytes(Utility.Serialize(Me.eBreite))
            archiveStream.WriteBytes(Utility.Serialize(Me.iLieferArt))
            archiveStream.WriteBytes(Utility.Serialize(Me.eStaerke))
            archiveStream.WriteBytes(Utility.Serialize(Me.sProfilErw))
            archiveStream.WriteBytes(Utility.Serialize(Me.sProfilVariante))
            archiveStream.WriteBytes(Utility.Serialize(Me.sEigenKey))
            archiveStream.WriteBytes(Utility.Serialize(Me.iOperator))
            archiveStream.WriteBytes(Utility.Serialize(Me.sEigenWert))

            ' Only reached after all members were written; a failed write propagates through the
            ' Finally.
            transformation = archiveStream.ToArray()
         Finally
            archiveStream.Flush()
            archiveStream.Close()
         End Try

         Return transformation
      End Function

#End Region

   End Class

End Namespace
