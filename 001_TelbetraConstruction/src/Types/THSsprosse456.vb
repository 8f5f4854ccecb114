  ' Stores a small record of three numbers and one fixed-width text, and turns it into bytes and
  ' back. SizeOf, Serialize and Deserialize handle the four fields in one order: diffmass, wiener,
  ' breite, steg. That shared order is the byte layout, since nothing in the stream marks where a
  ' field starts. Clone builds a fresh instance and copies each field into it.
  Imports Telbetra.Construction.Text
  Imports Telbetra.Framework.IO

  Namespace Types

     Public NotInheritable Class THSsprosse456
        Implements ISimpleCloneable(Of THSsprosse456), ITransformable
#Region "Fields"
        Private m_diffmass As Single
        Private m_wiener As Int16
        Private m_breite As Single
        ''' <summary>
        ''' Width 11, which the steg setter keeps for all later values.
        ''' </summary>
        Private m_steg As New FixedString(11)
        ''' <summary>
        ''' Reported by Version only. Deserialize reads without comparing it.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers have already created m_steg at width 11 when this reads into it.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
          Deserialize(transformation)
        End Sub
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
        Public Property diffmass() As Single
           Get
              Return Me.m_diffmass
           End Get
           Set(ByVal value As Single)
              Me.m_diffmass = value
           End Set
        End Property ' diffmass

        Public Property wiener() As Int16
           Get
              Return Me.m_wiener
           End Get
           Set(ByVal value As Int16)
              Me.m_wiener = value
           End Set
        End Property ' wiener

        Public Property breite() As Single
           Get
              Return Me.m_breite
           End Get
           Set(ByVal value As Single)
              Me.m_breite = value
           End Set
        End Property ' breite

        Public Property steg() As FixedString
           Get
              Return Me.m_steg
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              ' Takes the length from the existing field, so steg stays 11 wide even if the value
              ' is wider or narrower.
              Me.m_steg = New FixedString(Me.m_steg.Length, value)
           End Set
        End Property ' steg

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
           Get
              Return s_Version
           End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
          Dim s As New ArchiveStream(transformation)
          Try
            ' Each read continues from the stream position left by the previous call, so this
            ' order must mirror Serialize.
            Utility.Deserialize(s, Me.diffmass)
            Utility.Deserialize(s, Me.wiener)
            Utility.Deserialize(s, Me.breite)
            Utility.Deserialize(s, Me.steg)
          Finally
            ' Runs even when a read throws. Fields read before the failure keep their new values.
            s.Flush()
            s.Close()
          End Try 'Try
        End Sub
#End Region ' Properties

#Region "Methods"
        Public Function Clone() As THSsprosse456 Implements ISimpleCloneable(Of THSsprosse456).Clone
           Dim clonedVersion As New THSsprosse456
           clonedVersion.diffmass = Me.diffmass
           clonedVersion.wiener = Me.wiener
           clonedVersion.breite = Me.breite
           clonedVersion.steg = Me.steg.Clone
           Clone = clonedVersion
        End Function ' Clone

        ''' <summary>
        ''' Must cover the same four fields as Serialize, because Serialize passes this total to
        ''' ArchiveStream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
          SizeOf = 0
          SizeOf += Utility.SizeOf(Me.diffmass)
          SizeOf += Utility.SizeOf(Me.wiener)
          SizeOf += Utility.SizeOf(Me.breite)
          SizeOf += Utility.SizeOf(Me.steg)

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
          Dim s As New ArchiveStream(SizeOf)
          ' Assigned only after all four writes succeed. An exception skips the Return, so the
          ' method never returns Nothing.
          Dim transformation() As Byte = Nothing
          Try
            s.WriteBytes(Utility.Serialize(Me.diffmass))
            s.WriteBytes(Utility.Serialize(Me.wiener))
            s.WriteBytes(Utility.Serialize(Me.breite))
            s.WriteBytes(Utility.Serialize(Me.steg))
            transformation = s.ToArray

          Finally
            s.Flush()
            s.Close()
          End Try 'Try

          Return transformation
        End Function

#End Region ' Methods
  End Class
End Namespace
