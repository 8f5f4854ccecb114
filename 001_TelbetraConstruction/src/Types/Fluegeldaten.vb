' Holds two arrays of three Singles each plus several small Short, Boolean, Char and Byte values,
' and makes copies of them. The array getters expose the backing arrays, and their setters copy
' element-wise into them, so an instance never shares its arrays with a caller or with a clone.
' The constructor passes both arrays through the getters with 0.0F. The remaining fields keep
' their .NET defaults of 0, False and the null character.
Namespace Types
    ''' <summary>
    ''' Provides relevant data for STD help creation
    ''' </summary>
    Public NotInheritable Class Fluegeldaten
        Implements ISimpleCloneable(Of Fluegeldaten)

        'Real Record
        Private m_ePx(2) As Single
        ''' <summary>
        ''' Upper bound 2 gives three elements, matching ePx; the setters insist on exactly this
        ''' length.
        ''' </summary>
        Private m_ePy(2) As Single
        'Short Record
        Private m_iAnsSnr As Short
        Private m_iKorrSeite As Short
        'Boolean Record 
        Private m_bOfwGr180 As Boolean
        Private m_iEckPtrHorn As Short
        'Variable Record
        Private m_sVerbArt As Char
        ''' <summary>
        ''' Byte, so values range from 0 to 255, unlike the Short fields.
        ''' </summary>
        Private m_iVerbTyp As Byte


        ''' <summary>
        ''' Nothing throws ArgumentNullException, a two- or four-element array throws
        ''' ArgumentOutOfRangeException, and only a three-element array is copied in.
        ''' </summary>
        Public Property ePx() As Single()
            Get
                Return m_ePx
            End Get

            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_ePx.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_ePx, value.Length)
            End Set
        End Property


        Public Property ePy() As Single()
            Get
                Return m_ePy
            End Get

            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_ePy.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_ePy, value.Length)
            End Set
        End Property


        Public Property iAnsSnr() As Short
            Get
                Return m_iAnsSnr
            End Get

            Set(ByVal value As Short)
                m_iAnsSnr = value
            End Set
        End Property


        Public Property iKorrSeite() As Short
            Get
                Return m_iKorrSeite
            End Get

            Set(ByVal value As Short)
                m_iKorrSeite = value
            End Set
        End Property


        Public Property bOfwGr180() As Boolean
            Get
                Return m_bOfwGr180
            End Get

            Set(ByVal value As Boolean)
                m_bOfwGr180 = value
            End Set
        End Property


        Public Property iEckPtrHorn() As Short
            Get
                Return m_iEckPtrHorn
            End Get

            Set(ByVal value As Short)
                m_iEckPtrHorn = value
            End Set
        End Property


        Public Property sVerbArt() As Char
            Get
                Return m_sVerbArt
            End Get

            Set(ByVal value As Char)
                m_sVerbArt = value
            End Set
        End Property


        Public Property iVerbTyp() As Byte
            Get
                Return m_iVerbTyp
            End Get

            Set(ByVal value As Byte)
                m_iVerbTyp = value
            End Set
        End Property


        Public Sub New()
            Utility.Initialize(Of Single)(ePx, 0.0F)
            Utility.Initialize(Of Single)(ePy, 0.0F)
        End Sub


        Public Function Clone() As Fluegeldaten Implements ISimpleCloneable(Of Fluegeldaten).Clone
            Dim result As New Fluegeldaten

            ' Copies into the arrays the new instance already owns, so changing a point in the
            ' clone leaves this one untouched.
            Array.Copy(ePx, result.ePx, ePx.Length)
            Array.Copy(ePy, result.ePy, ePy.Length)
            result.iAnsSnr = iAnsSnr
            result.iKorrSeite = iKorrSeite
            result.bOfwGr180 = bOfwGr180
            result.iEckPtrHorn = iEckPtrHorn
            result.sVerbArt = sVerbArt
            result.iVerbTyp = iVerbTyp

            Return result
        End Function
    End Class
End Namespace
