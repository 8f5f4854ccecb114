  ' Stores a record of four fixed-width texts and two Single values, and converts it to and from a
  ' byte array. SizeOf, Serialize and Deserialize walk the same six fields in the same order:
  ' profnr, skizze, sPrgNr, eZuBrHobel, eflg, sKantForm. That order alone defines the byte layout.
  ' The byte-array constructor runs Deserialize on a fresh instance, and Clone copies field by
  ' field.
  Imports Telbetra.Construction.Text
  Imports Telbetra.Framework.IO

  Namespace Types
     Public NotInheritable Class THSsprrahmaussen
        Implements ISimpleCloneable(Of THSsprrahmaussen), ITransformable
#Region "Fields"
        ''' <summary>
        ''' The widths are 11 for profnr, 8 for skizze, and 3 each for sPrgNr and sKantForm. Each
        ''' setter keeps its own field's width.
        ''' </summary>
        Private m_profnr As New FixedString(11)
        Private m_skizze As New FixedString(8)
        Private m_sPrgNr As New FixedString(3)
        Private m_eZuBrHobel As Single
        Private m_eflg As Single
        Private m_sKantForm As New FixedString(3)
        ''' <summary>
        ''' Exposed through Version. Deserialize does not compare it with anything.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation As Byte())
          ' Field initializers have already created the four FixedString fields at their widths
          ' when this runs.
          Deserialize(transformation)
        End Sub
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
        Public Property profnr() As FixedString
           Get
              Return Me.m_profnr
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
           End Set
        End Property ' profnr

        Public Property skizze() As FixedString
           Get
              Return Me.m_skizze
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_skizze = New FixedString(Me.m_skizze.Length, value)
           End Set
        End Property ' skizze

        Public Property sPrgNr() As FixedString
           Get
              Return Me.m_sPrgNr
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              ' The length comes from the current field, so sPrgNr stays 3 wide whatever the
              ' caller passes.
              Me.m_sPrgNr = New FixedString(Me.m_sPrgNr.Length, value)
           End Set
        End Property ' sPrgNr

        Public Property eZuBrHobel() As Single
           Get
              Return Me.m_eZuBrHobel
           End Get
           Set(ByVal value As Single)
              Me.m_eZuBrHobel = value
           End Set
        End Property ' eZuBrHobel

        Public Property eflg() As Single
           Get
              Return Me.m_eflg
           End Get
           Set(ByVal value As Single)
              Me.m_eflg = value
           End Set
        End Property ' eflg

        Public Property sKantForm() As FixedString
           Get
              Return Me.m_sKantForm
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_sKantForm = New FixedString(Me.m_sKantForm.Length, value)
           End Set
        End Property ' sKantForm

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
           Get
              Return s_Version
           End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
          ' Each Utility.Deserialize call reads on from where the previous one stopped in this
          ' stream.
          Dim s As New ArchiveStream(transformation)
          Try
            ' Reordering these lines, or adding a field here at a different position than in
            ' Serialize, shifts every later field onto the wrong bytes.
            Utility.Deserialize(s, Me.profnr)
            Utility.Deserialize(s, Me.skizze)
            Utility.Deserialize(s, Me.sPrgNr)
            Utility.Deserialize(s, Me.eZuBrHobel)
            Utility.Deserialize(s, Me.eflg)
            Utility.Deserialize(s, Me.sKantForm)

          Finally
            ' Runs even when a read fails. Fields read before the failure keep their new values,
            ' and the others keep their old ones.
            s.Flush()
            s.Close()
          End Try 'Try
        End Sub
#End Region ' Properties

#Region "Methods"
        Public Function Clone() As THSsprrahmaussen Implements ISimpleCloneable(Of THSsprrahmaussen).Clone
           Dim clonedVersion As New THSsprrahmaussen
           clonedVersion.profnr = Me.profnr.Clone
           clonedVersion.skizze = Me.skizze.Clone
           clonedVersion.sPrgNr = Me.sPrgNr.Clone
           clonedVersion.eZuBrHobel = Me.eZuBrHobel
           clonedVersion.eflg = Me.eflg
           ' Each FixedString is cloned and rewrapped by its setter. The two Single values are
           ' copied directly.
           clonedVersion.sKantForm = Me.sKantForm.Clone
           Clone = clonedVersion
        End Function ' Clone


        ''' <summary>
        ''' Must list the same six fields as Serialize, because Serialize passes this total to
        ''' ArchiveStream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
          SizeOf = 0
          SizeOf += Utility.SizeOf(Me.profnr)
          SizeOf += Utility.SizeOf(Me.skizze)
          SizeOf += Utility.SizeOf(Me.sPrgNr)
          SizeOf += Utility.SizeOf(Me.eZuBrHobel)
          SizeOf += Utility.SizeOf(Me.eflg)
          SizeOf += Utility.SizeOf(Me.sKantForm)


        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
          Dim s As New ArchiveStream(SizeOf)
          ' Assigned only after all six writes, inside the Try. If any write throws, the Return is
          ' never reached.
          Dim transformation() As Byte = Nothing
          Try
            s.WriteBytes(Utility.Serialize(Me.profnr))
            s.WriteBytes(Utility.Serialize(Me.skizze))
            s.WriteBytes(Utility.Serialize(Me.sPrgNr))
            s.WriteBytes(Utility.Serialize(Me.eZuBrHobel))
            s.WriteBytes(Utility.Serialize(Me.eflg))
            s.WriteBytes(Utility.Serialize(Me.sKantForm))
            ' ToArray is taken before the Finally block closes the stream.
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
