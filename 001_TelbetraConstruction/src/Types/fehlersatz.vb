' Bundles a Char flag, six Short numbers and a text into one record and copies it field by field;
' the Char starts as the null character and the Shorts at 0 until set.
Namespace Types
    ''' <summary>
    ''' Provides all the attributes necessary for validating defect records
    ''' </summary>
    Public NotInheritable Class Fehlersatz
        Implements ISimpleCloneable(Of Fehlersatz)

#Region "Private Fields"
        'Character Record 
        Private m_sKz As Char
        'Short Record 
        Private m_iKlassNr As Short
        Private m_iIdNr As Short
        Private m_iFehlerNr As Short
        Private m_iErrorKode As Short
        Private m_iErrorTyp As Short
        Private m_iAnz As Short
        'String Record 
        Private m_sText As String = String.Empty
#End Region


#Region "Public Properties"
        Public Property sKz() As Char
            Get
                Return m_sKz
            End Get

            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property


        Public Property iKlassNr() As Short
            Get
                Return m_iKlassNr
            End Get

            Set(ByVal value As Short)
                m_iKlassNr = value
            End Set
        End Property


        Public Property iIdNr() As Short
            Get
                Return m_iIdNr
            End Get

            Set(ByVal value As Short)
                m_iIdNr = value
            End Set
        End Property


        Public Property iFehlerNr() As Short
            Get
                Return m_iFehlerNr
            End Get

            Set(ByVal value As Short)
                m_iFehlerNr = value
            End Set
        End Property


        Public Property iErrorKode() As Short
            Get
                Return m_iErrorKode
            End Get

            Set(ByVal value As Short)
                m_iErrorKode = value
            End Set
        End Property


        Public Property iErrorTyp() As Short
            Get
                Return m_iErrorTyp
            End Get

            Set(ByVal value As Short)
                m_iErrorTyp = value
            End Set
        End Property


        Public Property iAnz() As Short
            Get
                Return m_iAnz
            End Get

            Set(ByVal value As Short)
                m_iAnz = value
            End Set
        End Property


        Public Property sText() As String
            Get
                Return m_sText
            End Get

            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sText = value
            End Set
        End Property
#End Region


#Region "Public Methods"
        ''' <summary>
        ''' All fields but sText are value types, and sText's reference can be shared because .NET
        ''' strings are immutable. Each copy goes through the property setters, so the sText null
        ''' check applies here too, but it cannot fire because the source field is never null.
        ''' </summary>
        Public Function Clone() As Fehlersatz Implements ISimpleCloneable(Of Fehlersatz).Clone
            Dim result As New Fehlersatz

            result.sKz = sKz
            result.iKlassNr = iKlassNr
            result.iIdNr = iIdNr
            result.iFehlerNr = iFehlerNr
            result.iErrorKode = iErrorKode
            result.iErrorTyp = iErrorTyp
            result.iAnz = iAnz
            result.sText = sText

            Return result
        End Function
#End Region

    End Class
End Namespace
