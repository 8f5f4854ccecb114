' Holds one variant record built from scalars, a string and six fixed-size arrays, and duplicates
' it through Clone. The arrays are allocated by their field declarations, passed to Initialize in
' the constructor, and never replaced. Getters return the live array, and setters copy a
' same-length array into it. Clone constructs a new instance so that it owns fresh arrays, then
' copies scalars through the properties and array contents with Array.Copy. The string array is
' the exception and goes to Utility.Clone instead.
Namespace Types
    Public NotInheritable Class TKSstulpvariante
        Implements ISimpleCloneable(Of TKSstulpvariante)

        Public Property eMaxFlgBr As Single
        Public Property iSysPtr As Short
        Public Property iPtrEgBl As Short
        Public Property iVarNr As Short
        Public Property iPtrVar As Short
        Public Property iBasisAusf As Short
        Public Property bStandard As Boolean
        Public Property bBeschlagfalzMitStulp As Boolean
        Public Property bDrehenPruefen As Boolean

        ''' <summary>
        ''' Bounds 0 To 3, 0 To 2 make 4 × 3 = 12 elements. Because the setter checks only the total
        ''' Length, a 2 × 6 Short(,) array would also be accepted, and its elements would be copied
        ''' in row-major order into the 4 × 3 layout.
        ''' </summary>
        Private m_iStdPtr(0 To 3, 0 To 2) As Short
        Public Property iStdPtr As Short(,)
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iStdPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iStdPtr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This has the same 4 × 3 shape as iStdPtr, so both tables take the same index pairs; the
        ''' constructor passes it to Initialize with False.
        ''' </summary>
        Private m_bUeberEntf(0 To 3, 0 To 2) As Boolean
        Public Property bUeberEntf As Boolean(,)
            Get
                Return m_bUeberEntf
            End Get
            Set(value As Boolean(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bUeberEntf.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bUeberEntf, value.Length)
            End Set
        End Property

        Public Property iStPtr As Short
        Public Property iStZusPtr As Short
        Public Property yStLage As Byte

        ''' <summary>
        ''' yStEckPtr and yStZusEckPtr each hold 3 × 3 = 9 bytes, while yDichtung holds 4 × 3 = 12.
        ''' A value sized for one of the 3 × 3 tables is therefore rejected by the yDichtung setter
        ''' with ArgumentOutOfRangeException.
        ''' </summary>
        Private m_yStEckPtr(0 To 2, 0 To 2) As Byte
        Public Property yStEckPtr As Byte(,)
            Get
                Return m_yStEckPtr
            End Get
            Set(value As Byte(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yStEckPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_yStEckPtr, value.Length)
            End Set
        End Property

        Private m_yDichtung(0 To 3, 0 To 2) As Byte
        Public Property yDichtung As Byte(,)
            Get
                Return m_yDichtung
            End Get
            Set(value As Byte(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yDichtung.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_yDichtung, value.Length)
            End Set
        End Property

        Public Property yStZusLage As Byte

        Private m_yStZusEckPtr(0 To 2, 0 To 2) As Byte
        Public Property yStZusEckPtr As Byte(,)
            Get
                Return m_yStZusEckPtr
            End Get
            Set(value As Byte(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yStZusEckPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_yStZusEckPtr, value.Length)
            End Set
        End Property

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

        ''' <summary>
        ''' Holds three strings (0 To 2). As with the other arrays, the getter exposes the live
        ''' array, so element writes made through it are not checked by the setter.
        ''' </summary>
        Private m_sOnline(0 To 2) As String
        Public Property sOnline As String()
            Get
                Return m_sOnline
            End Get
            Set(value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sOnline.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sOnline, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Each array is passed to Initialize together with a value of its element type: zero for
        ''' the Short and Byte tables, False for bUeberEntf and String.Empty for sOnline.
        ''' </summary>
        Sub New()
            Initialize(Me.iStdPtr, CShort(0))
            Initialize(Me.bUeberEntf, False)
            Initialize(Me.yStEckPtr, CByte(0))
            Initialize(Me.yDichtung, CByte(0))
            Initialize(Me.yStZusEckPtr, CByte(0))
            Initialize(Me.sOnline, String.Empty)
        End Sub


        Public Function Clone() As TKSstulpvariante Implements ISimpleCloneable(Of TKSstulpvariante).Clone
            Dim rReturn As New TKSstulpvariante

            rReturn.eMaxFlgBr = Me.eMaxFlgBr
            rReturn.iSysPtr = Me.iSysPtr
            rReturn.iPtrEgBl = Me.iPtrEgBl
            rReturn.iVarNr = Me.iVarNr
            rReturn.iPtrVar = Me.iPtrVar
            rReturn.iBasisAusf = Me.iBasisAusf
            rReturn.bStandard = Me.bStandard
            rReturn.bBeschlagfalzMitStulp = Me.bBeschlagfalzMitStulp
            rReturn.bDrehenPruefen = Me.bDrehenPruefen
            ' Rank-two arrays are copied with Array.Copy over their total Length, which walks both
            ' arrays in the same row-major order. Since source and target have identical shapes,
            ' every element lands at the same index pair.
            Array.Copy(Me.iStdPtr, rReturn.iStdPtr, Me.iStdPtr.Length)
            Array.Copy(Me.bUeberEntf, rReturn.bUeberEntf, Me.bUeberEntf.Length)
            rReturn.iStPtr = Me.iStPtr
            rReturn.iStZusPtr = Me.iStZusPtr
            rReturn.yStLage = Me.yStLage
            Array.Copy(Me.yStEckPtr, rReturn.yStEckPtr, Me.yStEckPtr.Length)
            Array.Copy(Me.yDichtung, rReturn.yDichtung, Me.yDichtung.Length)
            rReturn.yStZusLage = Me.yStZusLage
            Array.Copy(Me.yStZusEckPtr, rReturn.yStZusEckPtr, Me.yStZusEckPtr.Length)
            rReturn.sBez = Me.sBez
            Utility.Clone(Me.sOnline, rReturn.sOnline)

            Return rReturn
        End Function

    End Class
End Namespace
