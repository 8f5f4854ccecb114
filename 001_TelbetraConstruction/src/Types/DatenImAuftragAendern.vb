' Holds four arrays of 29 entries each: one Int16, one Boolean and two String. Each array is
' allocated by its declaration with that fixed length. The setters accept only 29-element arrays
' and copy the values into the existing ones. Clone builds a new instance, whose constructor
' prepares all four arrays through Utility.Initialize. It then copies the Int16 and Boolean arrays
' with Array.Copy and the two string arrays through Utility.Clone.
Option Explicit On
Option Strict On
Option Infer Off

Namespace Types
    Public NotInheritable Class DatenImAuftragAendern
        Implements ISimpleCloneable(Of DatenImAuftragAendern)

#Region " Constructor "
        Public Sub New()
            ' Each array gets a starting value of its own element type: a typed Int16 zero, False,
            ' and String.Empty for both string arrays.
            Utility.Initialize(iFlag, CType(0, Int16))
            Utility.Initialize(bErsetze, False)
            Utility.Initialize(sVon, String.Empty)
            Utility.Initialize(sNach, String.Empty)
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As DatenImAuftragAendern Implements ISimpleCloneable(Of DatenImAuftragAendern).Clone
            Dim obj As New DatenImAuftragAendern
            Array.Copy(iFlag, obj.iFlag, iFlag.Length)
            Array.Copy(bErsetze, obj.bErsetze, bErsetze.Length)
            Utility.Clone(sVon, obj.sVon)
            Utility.Clone(sNach, obj.sNach)
            Return obj
        End Function
#End Region


#Region "Properties"
        ''' <summary>
        ''' Upper bound 28 gives 29 elements, indices 0 to 28. The other three arrays have the same
        ''' length.
        ''' </summary>
        Private m_iFlag(28) As Int16
        Public Property iFlag() As Int16()
            Get
                Return m_iFlag
            End Get
            Set(ByVal value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A 28- or 30-element array throws ArgumentOutOfRangeException. A 29-element array
                ' has its values copied into the existing one, so getters keep returning the same
                ' instance.
                If m_iFlag.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iFlag, value.Length)
            End Set
        End Property

        Private m_bErsetze(28) As Boolean
        Public Property bErsetze() As Boolean()
            Get
                Return m_bErsetze
            End Get
            Set(ByVal value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bErsetze.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bErsetze, value.Length)
            End Set
        End Property

        Private m_sVon(28) As String
        Public Property sVon() As String()
            Get
                Return m_sVon
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sVon.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sVon, value.Length)
            End Set
        End Property

        Private m_sNach(28) As String
        Public Property sNach() As String()
            Get
                Return m_sNach
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sNach.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sNach, value.Length)
            End Set
        End Property

#End Region


    End Class
End Namespace
