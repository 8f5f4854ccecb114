' Same layout as the muntin variant, except that a Short field number takes the place of the first
' text field, leaving two fixed-width text fields, one Single and three Shorts besides it. The
' text setters rebuild the stored FixedString with the current field's width (11 and 15). Each
' assignment therefore keeps the declared width and does not keep the caller's instance. Clone
' copies the numbers directly and passes the text fields' own Clone results through those setters.
Namespace Types
    ''' <summary>
    ''' Provides covered profile of frame/joint/system with coming from FIX and AUF.LSP then composed and validated in real time.
    ''' </summary>
    Public NotInheritable Class FluegelabdeckProfilSystem
        Implements ISimpleCloneable(Of FluegelabdeckProfilSystem)


#Region "Private Fields"
        'Short Record
        Private m_iFeldNr As Short
        'String Record 
        Private m_sAbdeckProfil As New Text.FixedString(11)
        ''' <summary>
        ''' Declared 15 wide; the setter reuses this Length for every new value.
        ''' </summary>
        Private m_sBezProfil As New Text.FixedString(15)
        'Real Record 
        Private m_eWert As Single
        'Short Record
        Private m_iWas As Short
        Private m_iArt As Short
        Private m_iStdPtr As Short
#End Region


#Region "Public Properties"
        Public Property iFeldNr() As Short
            Get
                Return m_iFeldNr
            End Get

            Set(ByVal value As Short)
                m_iFeldNr = value
            End Set
        End Property


        Public Property sAbdeckProfil() As Text.FixedString
            Get
                Return m_sAbdeckProfil
            End Get

            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The new FixedString takes the existing width, not the incoming one; Nothing
                ' throws ArgumentNullException before the field is touched.
                m_sAbdeckProfil = New Text.FixedString(m_sAbdeckProfil.Length, value)
            End Set
        End Property


        Public Property sBezProfil() As Text.FixedString
            Get
                Return m_sBezProfil
            End Get

            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sBezProfil = New Text.FixedString(m_sBezProfil.Length, value)
            End Set
        End Property


        Public Property eWert() As Single
            Get
                Return m_eWert
            End Get

            Set(ByVal value As Single)
                m_eWert = value
            End Set
        End Property


        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get

            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property


        Public Property iArt() As Short
            Get
                Return m_iArt
            End Get

            Set(ByVal value As Short)
                m_iArt = value
            End Set
        End Property


        Public Property iStdPtr() As Short
            Get
                Return m_iStdPtr
            End Get

            Set(ByVal value As Short)
                m_iStdPtr = value
            End Set
        End Property
#End Region


#Region "Public Methods"
        Public Function Clone() As FluegelabdeckProfilSystem Implements ISimpleCloneable(Of FluegelabdeckProfilSystem).Clone
            Dim result As New FluegelabdeckProfilSystem

            result.iFeldNr = iFeldNr
            ' Value fields are copied directly; only the two text fields need their own Clone.
            result.sAbdeckProfil = sAbdeckProfil.Clone()
            result.sBezProfil = sBezProfil.Clone()
            result.eWert = eWert
            result.iWas = iWas
            result.iArt = iArt
            result.iStdPtr = iStdPtr

            Return result
        End Function
#End Region

    End Class
End Namespace
