' Groups three fixed-width text fields with a Single value and three Short values into one record.
' Each text setter wraps the incoming value in a new FixedString built with the width of the field
' it replaces. The widths given at declaration (11, 11 and 15) are therefore passed on every
' assignment, and the caller's object is not kept. Clone reads each text field's own Clone and
' hands it through those setters, so the widths follow the same path.
Namespace Types
    ''' <summary>
    ''' Provides covered profile of muntin with coming from FIX and AUF.LSP then composed and validated in real time.
    ''' </summary>
    Public NotInheritable Class FluegelabdeckProfilSprosse
        Implements ISimpleCloneable(Of FluegelabdeckProfilSprosse)

#Region "Private Fields"
        'String Record 
        Private m_sProfilSprosse As New Text.FixedString(11)
        ''' <summary>
        ''' Width 11, the same as the profile field above; the setters read this back through
        ''' Length.
        ''' </summary>
        Private m_sAbdeckProfil As New Text.FixedString(11)
        Private m_sBezProfil As New Text.FixedString(15)
        'Real Record 
        Private m_eWert As Single
        'Short Record
        Private m_iWas As Short
        Private m_iArt As Short
        Private m_iStdPtr As Short
#End Region


#Region "Public Properties"
        Public Property sProfilSprosse() As Text.FixedString
            Get
                Return m_sProfilSprosse
            End Get

            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Uses the old field's Length, not the value's, so assigning a FixedString of
                ' another width still yields a field created with width 11; Nothing throws
                ' ArgumentNullException.
                m_sProfilSprosse = New Text.FixedString(m_sProfilSprosse.Length, value)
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

                ' Width 15 is taken from the current field each time, as for the two 11-wide
                ' fields.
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
        Public Function Clone() As FluegelabdeckProfilSprosse Implements ISimpleCloneable(Of FluegelabdeckProfilSprosse).Clone
            Dim result As New FluegelabdeckProfilSprosse

            ' Goes through the setter, so the cloned text is wrapped once more in a new
            ' FixedString of the target field's width.
            result.sProfilSprosse = sProfilSprosse.Clone()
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
