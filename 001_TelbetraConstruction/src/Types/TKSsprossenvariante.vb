' Holds one variant record made of scalars, strings and three fixed-size arrays: four Shorts, a
' four-dimensional Byte table and two strings. Each array is allocated once by its field
' declaration, passed to Initialize by the constructor, and afterwards only has its contents
' changed. Getters return the live array, and setters copy into it after checking the element
' count. Clone therefore builds a new instance, whose constructor supplies fresh arrays, and
' copies the contents across.
Namespace Types
    Public NotInheritable Class TKSsprossenvariante
        Implements ISimpleCloneable(Of TKSsprossenvariante)

        Public Property eMass As Single
        Public Property iVarNr As Short
        Public Property iPtrEgBl As Short

        Private m_iStdPtr(0 To 3) As Short
        Public Property iStdPtr As Short()
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iStdPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iStdPtr, value.Length)
            End Set
        End Property

        Public Property iWiener As Short

        ''' <summary>
        ''' Bounds 0 To 3, 0 To 2, 0 To 2, 0 To 3 give 4 × 3 × 3 × 4 = 144 bytes. The setter
        ''' compares only the total Length, so any rank-four Byte array with 144 elements, such as
        ''' one sized 3 × 4 × 3 × 4, passes the check and is copied in row-major order.
        ''' </summary>
        Private m_yEckPtr(0 To 3, 0 To 2, 0 To 2, 0 To 3) As Byte
        Public Property yEckPtr As Byte(,,,)
            Get
                Return m_yEckPtr
            End Get
            Set(value As Byte(,,,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yEckPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_yEckPtr, value.Length)
            End Set
        End Property

        Public Property yLage As Byte
        Public Property sTyp As Char
        Private m_sBez As String = String.Empty
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property
        Private m_sDruckText(0 To 1) As String
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property
        Private m_sOnline As String = String.Empty
        Public Property sOnline As String
            Get
                Return m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property
        Private m_sSerie As String = String.Empty
        Public Property sSerie As String
            Get
                Return m_sSerie
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSerie = value
            End Set
        End Property


        ''' <summary>
        ''' This runs after the field initialisers, so the three arrays already exist at their fixed
        ''' sizes. Each one is handed to Initialize with a zero or String.Empty value.
        ''' </summary>
        Sub New()
            Initialize(Me.iStdPtr, CShort(0))
            Initialize(Me.yEckPtr, CByte(0))
            Initialize(Me.sDruckText, String.Empty)
        End Sub


        Public Function Clone() As TKSsprossenvariante Implements ISimpleCloneable(Of TKSsprossenvariante).Clone
            Dim rReturn As New TKSsprossenvariante

            rReturn.eMass = Me.eMass
            rReturn.iVarNr = Me.iVarNr
            rReturn.iPtrEgBl = Me.iPtrEgBl
            ' Array.Copy is enough for the Short and Byte arrays because their elements are
            ' values, so the copy's arrays do not change when this object's arrays do.
            Array.Copy(Me.iStdPtr, rReturn.iStdPtr, Me.iStdPtr.Length)
            rReturn.iWiener = Me.iWiener
            Array.Copy(Me.yEckPtr, rReturn.yEckPtr, Me.yEckPtr.Length)
            rReturn.yLage = Me.yLage
            rReturn.sTyp = Me.sTyp
            rReturn.sBez = Me.sBez
            Utility.Clone(Me.sDruckText, rReturn.sDruckText)
            rReturn.sOnline = Me.sOnline
            rReturn.sSerie = Me.sSerie

            Return rReturn
        End Function

    End Class
End Namespace
