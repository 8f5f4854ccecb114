' Holds two plain strings and a two-entry print-text array, and can copy itself. Unlike the
' FixedString-based types nearby, its text fields have no set width. The setters reject Nothing,
' and with the String.Empty initializers this keeps both string fields non-Nothing at all times.
Namespace Types
  Public NotInheritable Class THSrschiene
     Implements ISimpleCloneable(Of THSrschiene)
#Region "Fields"
     Private m_sKbez As String = String.Empty
     Private m_sBez As String = String.Empty
     ''' <summary>
     ''' Upper bound 1 gives two elements.
     ''' </summary>
     Private m_sDruckText(1) As String
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
     Public Sub New()
        Utility.Initialize(Me.sDruckText, String.Empty)
     End Sub ' New
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
     Public Property sKbez() As String
        Get
           Return Me.m_sKbez
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sKbez = value
        End Set
     End Property ' sKbez

     Public Property sBez() As String
        Get
           Return Me.m_sBez
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sBez = value
        End Set
     End Property ' sBez

     Public Property sDruckText() As String()
        Get
           Return Me.m_sDruckText
        End Get
        Set(ByVal value() As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' Example: a one-element array gives 2 <> 1 and throws before anything is copied.
           If Me.m_sDruckText.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_sDruckText.Length <> value.Length Then

           Array.Copy(value, Me.m_sDruckText, value.Length)
        End Set
     End Property ' sDruckText
#End Region ' Properties

#Region "Methods"
     Public Function Clone() As THSrschiene Implements ISimpleCloneable(Of THSrschiene).Clone
        Dim clonedVersion As New THSrschiene
        ' .NET strings are immutable, so sharing the references gives the clone values that cannot
        ' change through the original.
        clonedVersion.sKbez = Me.sKbez
        clonedVersion.sBez = Me.sBez
        ' Copies into the clone's own array, which its constructor already set up.
        Utility.Clone(Me.sDruckText, clonedVersion.sDruckText)
        Clone = clonedVersion
     End Function ' Clone
#End Region ' Methods
  End Class
End Namespace
