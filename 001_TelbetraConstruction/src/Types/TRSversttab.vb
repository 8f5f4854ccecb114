' Holds a record of three Int16 values and one string, with a Clone that copies all four into a
' new instance through a With initializer.
Namespace Types

    Public NotInheritable Class TRSversttab
        Implements ISimpleCloneable(Of TRSversttab)

        ''' <summary>
        ''' iTabNr, iVptr and iVanz are stored exactly as given; nothing here checks their range or
        ''' relates them.
        ''' </summary>
        Private m_iTabNr As Int16
        Public Property iTabNr As Int16
            Get
                Return m_iTabNr
            End Get
            Set(value As Int16)
                m_iTabNr = value
            End Set
        End Property

        Private m_iVptr As Int16
        Public Property iVptr As Int16
            Get
                Return m_iVptr
            End Get
            Set(value As Int16)
                m_iVptr = value
            End Set
        End Property

        Private m_iVanz As Int16
        Public Property iVanz As Int16
            Get
                Return m_iVanz
            End Get
            Set(value As Int16)
                m_iVanz = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and never accepts Nothing, so Clone can pass it through the
        ''' setter without an ArgumentNullException.
        ''' </summary>
        Private m_sBez As String = String.Empty
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' The Int16 values are copied by value, and the string reference can be shared because
        ''' .NET strings cannot be changed in place.
        ''' </summary>
        Public Function Clone() As TRSversttab Implements ISimpleCloneable(Of TRSversttab).Clone
            Return New TRSversttab With { _
                .iTabNr = iTabNr, _
                .iVptr = iVptr, _
                .iVanz = iVanz, _
                .sBez = sBez _
            }
        End Function

    End Class

End Namespace
