' Holds two Single thicknesses and four strings, and Clone makes a new instance from them through
' the setters. The constructor sets all four strings to String.Empty, and each string setter
' refuses Nothing. So no string property returns Nothing, and Clone can pass every value back
' through a setter without raising ArgumentNullException. GlasProduktScheibe stores nine of these
' in its tVbElement array.
Namespace Types

    Public NotInheritable Class GlasProduktVerbundElement
        Implements ISimpleCloneable(Of GlasProduktVerbundElement)


        ''' <summary>
        ''' The two Single fields keep their default 0; only the strings need a starting value,
        ''' because their setters reject Nothing.
        ''' </summary>
        Public Sub New()
            Me.m_sVbScheibeKey = String.Empty
            Me.m_sVbScheibeBez = String.Empty
            Me.m_sVbStoffKey = String.Empty
            Me.m_sVbStoffBez = String.Empty
        End Sub


        Private m_sVbScheibeKey As String
        Public Property sVbScheibeKey() As String
            Get
                Return Me.m_sVbScheibeKey
            End Get
            Set(ByVal value As String)
                ' The same rule holds for all four strings: Nothing throws, while an empty string
                ' is stored.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVbScheibeKey = value
            End Set
        End Property

        Private m_sVbScheibeBez As String
        Public Property sVbScheibeBez() As String
            Get
                Return Me.m_sVbScheibeBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVbScheibeBez = value
            End Set
        End Property

        ''' <summary>
        ''' No range check, so negative or zero thicknesses are stored as given.
        ''' </summary>
        Private m_eVbScheibeDicke As Single
        Public Property eVbScheibeDicke() As Single
            Get
                Return Me.m_eVbScheibeDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eVbScheibeDicke = value
            End Set
        End Property

        Private m_sVbStoffKey As String
        Public Property sVbStoffKey() As String
            Get
                Return Me.m_sVbStoffKey
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVbStoffKey = value
            End Set
        End Property

        Private m_sVbStoffBez As String
        Public Property sVbStoffBez() As String
            Get
                Return Me.m_sVbStoffBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVbStoffBez = value
            End Set
        End Property

        Private m_eVbStoffDicke As Single
        Public Property eVbStoffDicke() As Single
            Get
                Return Me.m_eVbStoffDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eVbStoffDicke = value
            End Set
        End Property


        ''' <summary>
        ''' Every member is a value type or an immutable string. The copy therefore shares nothing
        ''' that could be changed through either instance.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktVerbundElement Implements ISimpleCloneable(Of GlasProduktVerbundElement).Clone
            ' The object initializer runs the setters in the listed order after New, so the
            ' constructor's String.Empty defaults are overwritten.
            Return New GlasProduktVerbundElement With {.sVbScheibeKey = Me.sVbScheibeKey,
                                                       .sVbScheibeBez = Me.sVbScheibeBez,
                                                       .eVbScheibeDicke = Me.eVbScheibeDicke,
                                                       .sVbStoffKey = Me.sVbStoffKey,
                                                       .sVbStoffBez = Me.sVbStoffBez,
                                                       .eVbStoffDicke = Me.eVbStoffDicke}
        End Function
    End Class

End Namespace
