Namespace Types
    ''' <summary>
    ''' Daten, die aus dem Ex-Box "Systeme" auf den Personal Server übertragen und 
    ''' dort weiter verwendet werden.
    ''' </summary>
    Public NotInheritable Class TKSbldsystemProfil
        Implements ISimpleCloneable(Of TKSbldsystemProfil)

        Private m_iStdPtr As Short

        ''' <summary>
        ''' The values come from the defines in the comment below (1 and 2). The property does not
        ''' check the range.
        ''' </summary>
        Private m_iLageBezug As Short                    'Damit kann die Lage des Profils im System auf des System- bzw. der 
        'Glasleistenpunkt bezogen werden ( #define KS_BLD_SYS_AX_KOPPLUNG 1
        '                                  #define KS_BLD_SYS_EL_KOPPLUNG 2

        Private m_bBeiRiegelKopplungNehmen As Boolean    'Wenn TRUE wird dieses Systemprofil bei RiegelKopplung mitgekopppelt

        Private m_yLage As Byte                          'Kann die Lage eines Profils auch bezogen auf's Nachbarrahmen oder zum 
        'Stahlprofil sein als Ergänzung zu m_iLageBezug

        Private m_yWas As Byte                           'Definiert die Sparte

        ''' <summary>
        ''' The upper bound is 2, so the array holds three elements. The setter copies into this
        ''' array and throws on any other length, so the size stays three.
        ''' </summary>
        Private m_yEckPtr(2) As Byte                     'Die Ecke wo das Profil enden soll (wird nicht bei allen KZ's benötigt, aber immer belegt
        Public Property yEckPtr As Byte()
            Get
                Return m_yEckPtr
            End Get
            Set(ByVal Value As Byte())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yEckPtr.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_yEckPtr, Value.Length)
            End Set
        End Property

        Public Property iStdPtr As Short
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal Value As Short)
                m_iStdPtr = Value
            End Set
        End Property

        Public Property iLageBezug As Short
            Get
                Return m_iLageBezug
            End Get
            Set(ByVal Value As Short)
                m_iLageBezug = Value
            End Set
        End Property

        Public Property bBeiRiegelKopplungNehmen As Boolean
            Get
                Return m_bBeiRiegelKopplungNehmen
            End Get
            Set(ByVal Value As Boolean)
                m_bBeiRiegelKopplungNehmen = Value
            End Set
        End Property

        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal Value As Byte)
                m_yLage = Value
            End Set
        End Property

        Public Property yWas As Byte
            Get
                Return m_yWas
            End Get
            Set(ByVal Value As Byte)
                m_yWas = Value
            End Set
        End Property


        ''' <summary>
        ''' The clone gets its own yEckPtr array. Array.Copy fills the array that the new instance
        ''' created, not Me's array.
        ''' </summary>
        Public Function Clone() As TKSbldsystemProfil Implements ISimpleCloneable(Of TKSbldsystemProfil).Clone
            Dim oClone As New TKSbldsystemProfil()

            oClone.iStdPtr = Me.iStdPtr
            oClone.iLageBezug = Me.iLageBezug
            oClone.bBeiRiegelKopplungNehmen = Me.bBeiRiegelKopplungNehmen
            oClone.yLage = Me.yLage
            oClone.yWas = Me.yWas
            Array.Copy(Me.yEckPtr, oClone.yEckPtr, Me.yEckPtr.Length)

            Return oClone


        End Function
        ''' <summary>
        ''' The array is already sized by its declaration. The constructor only hands it to
        ''' Utility.Initialize.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(yEckPtr, Nothing)

        End Sub
    End Class
End Namespace
