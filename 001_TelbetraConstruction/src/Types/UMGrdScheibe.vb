' Holds one UMGrdScheibe entry (a Byte20 sKey, a Byte8 dDicke and a Byte2 bGedreht) and converts
' it to and from bytes. Serialize writes the three fields in that order to an ArchiveStream sized
' by SizeOf. Deserialize reads them back in the same order, and Clone copies each field into a new
' instance. UMGrdProdukt keeps four of these in its tScheibe array.
Imports Telbetra.Construction.Tags
Imports Telbetra.Framework.Interop.Win32.Types
Imports Telbetra.Framework.Interop.Win32

Namespace Types

   Public NotInheritable Class UMGrdScheibe

      Implements ISimpleCloneable(Of UMGrdScheibe)
      Implements ITransformable


#Region "Constructors"

      ''' <summary>
      ''' Empty because the field initializers already give each of the three fields a new instance.
      ''' </summary>
      Public Sub New()
      End Sub

      Public Sub New(ByVal transformation() As Byte)
         Me.Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      Private m_sKey As New Byte20


      Public Property sKey() As Byte20
         Get
            Return Me.m_sKey
         End Get
         Set(ByVal value As Byte20)
            ' Like every setter in this class, it rejects Nothing, so the getters never return
            ' Nothing.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_sKey = value
         End Set
      End Property

      Private m_dDicke As New Byte8


      Public Property dDicke() As Byte8
         Get
            Return Me.m_dDicke
         End Get
         Set(ByVal value As Byte8)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_dDicke = value
         End Set
      End Property

      Private m_bGedreht As New Byte2


      Public Property bGedreht() As Byte2
         Get
            Return Me.m_bGedreht
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Me.m_bGedreht = value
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
      ''' The read order sKey, dDicke, bGedreht must match Serialize and SizeOf. The Finally flushes
      ''' and closes the stream even when a read throws, and the exception still propagates.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
         Dim stream As New Framework.IO.ArchiveStream(transformation)
         Try
            Utility.Deserialize(stream, Me.sKey)
            Utility.Deserialize(stream, Me.dDicke)
            Utility.Deserialize(stream, Me.bGedreht)
         Finally
            stream.Flush()
            stream.Close()
         End Try
      End Sub


      ''' <summary>
      ''' Each field is replaced by the result of its own Clone rather than sharing this instance's
      ''' field object, and is assigned through the null-checking setter.
      ''' </summary>
      Public Function Clone() As UMGrdScheibe Implements ISimpleCloneable(Of UMGrdScheibe).Clone
         Dim tClone As New UMGrdScheibe

         tClone.sKey = Me.sKey.Clone
         tClone.dDicke = Me.dDicke.Clone
         tClone.bGedreht = Me.bGedreht.Clone

         Return tClone
      End Function


      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Return 0 _
            + Utility.SizeOf(Me.sKey) _
            + Utility.SizeOf(Me.dDicke) _
            + Utility.SizeOf(Me.bGedreht)
      End Function


      ''' <summary>
      ''' Fills a stream presized by SizeOf and takes its bytes before the Finally closes it. If a
      ''' write throws, the exception propagates and the Return is never reached.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim tstream As New Framework.IO.ArchiveStream(Me.SizeOf)
         Dim transformation() As Byte = Nothing

         Try
            tstream.WriteBytes(Utility.Serialize(Me.sKey))
            tstream.WriteBytes(Utility.Serialize(Me.dDicke))
            tstream.WriteBytes(Utility.Serialize(Me.bGedreht))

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
