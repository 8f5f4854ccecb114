  ' Holds one variant record with two fixed-width texts, a count, a five-entry TNutFalzDefinition
  ' array and a two-entry print-text array, and can copy itself. The arrays are allocated by their
  ' declarations and prepared in the constructor. After that, setters only copy elements into
  ' them, so an instance keeps the same two array objects for its whole life. Clone relies on
  ' this: it builds a new instance and copies into the arrays that instance already owns.
  Imports Telbetra.Construction.Text

  Namespace Types

     Public NotInheritable Class THSNutFalzVariante
        Implements ISimpleCloneable(Of THSNutFalzVariante)

#Region "Fields"
        ''' <summary>
        ''' Declared width 11. The sKbez setter reuses this width for every later value.
        ''' </summary>
        Private m_sKbez As New FixedString(11)
        Private m_sBez As New FixedString(30)
        Private m_iAnzNF As Int16
        ''' <summary>
        ''' Upper bound 4 gives five elements, so tNutFalz accepts only arrays of exactly length 5.
        ''' </summary>
        Private m_tNutFalz(4) As TNutFalzDefinition
        Private m_sDruckText(1) As String
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
        Public Sub New()
            ' Runs before any getter can hand out the arrays. sDruckText gets String.Empty as the
            ' second argument.
            Utility.Initialize(Me.tNutFalz)
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub ' New
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
        Public Property sKbez() As FixedString
            Get
                Return Me.m_sKbez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If ' If value Is Nothing Then

                ' Passes this field's current Length rather than anything from the value, so the
                ' declared width carries over to every assigned value.
                Me.m_sKbez = New FixedString(Me.m_sKbez.Length, value)
            End Set
        End Property ' sKbez

        Public Property sBez() As FixedString
            Get
                Return Me.m_sBez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If ' If value Is Nothing Then

                Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
            End Set
        End Property ' sBez

        Public Property iAnzNF() As Int16
            Get
                Return Me.m_iAnzNF
            End Get
            Set(ByVal value As Int16)
                Me.m_iAnzNF = value
            End Set
        End Property ' iAnzNF

        Public Property tNutFalz() As TNutFalzDefinition()
            Get
                Return Me.m_tNutFalz
            End Get
            Set(ByVal value() As TNutFalzDefinition)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If ' If value Is Nothing Then

                ' Example: assigning a four-element array gives 5 <> 4 and throws before anything
                ' is copied.
                If Me.m_tNutFalz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If ' If Me.m_tNutFalz.Length <> value.Length Then

                ' Copying element by element keeps any array reference taken earlier from the
                ' getter pointing at the current data.
                Array.Copy(value, Me.m_tNutFalz, value.Length)
            End Set
        End Property ' tNutFalz

        Public Property sDruckText() As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(ByVal value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If ' If value Is Nothing Then

                If Me.m_sDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If ' If Me.m_sDruckText.Length <> value.Length Then

                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property ' sDruckText
#End Region ' Properties

#Region "Methods"
        Public Function Clone() As THSNutFalzVariante Implements ISimpleCloneable(Of THSNutFalzVariante).Clone
            Dim clonedVersion As New THSNutFalzVariante
            clonedVersion.sKbez = Me.sKbez.Clone
            clonedVersion.sBez = Me.sBez.Clone
            clonedVersion.iAnzNF = Me.iAnzNF
            ' The target arrays were allocated by the new instance's constructor, which is why
            ' these calls copy into them instead of assigning.
            Utility.Clone(Me.tNutFalz, clonedVersion.tNutFalz)
            Utility.Clone(Me.sDruckText, clonedVersion.sDruckText)
            Clone = clonedVersion
        End Function ' Clone
#End Region ' Methods
     End Class ' THSNutFalzVariante

  End Namespace ' Telbetra.Construction.Types
