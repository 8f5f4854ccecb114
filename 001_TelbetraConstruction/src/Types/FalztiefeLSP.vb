' Holds an Integer number together with two fixed pairs of values, two Singles and two Strings,
' and produces independent copies of them. The array properties hand out the backing arrays
' themselves, while their setters copy incoming elements into those arrays instead of replacing
' them, so each instance keeps its own two-element storage for its whole life. The constructor and
' Clone both rely on this by working through the getters.
Namespace Types
    ''' <summary>
    ''' Provides a collection of falztiefe values that is associated with a once assigned AUF.LSP number.
    ''' </summary>
    Public NotInheritable Class FalztiefeLSP
        Implements ISimpleCloneable(Of FalztiefeLSP)


#Region "Private Fields"
        Private m_lLspNr As Integer
        ''' <summary>
        ''' Upper bound 1 gives two elements; the array setters and Clone depend on this length
        ''' staying fixed.
        ''' </summary>
        Private m_eFalzTiefe(1) As Single
        Private m_sFalzTiefeWechsel(1) As String
#End Region


#Region "Public Properties"
        Public Property lLspNr() As Integer
            Get
                Return m_lLspNr
            End Get

            Set(ByVal value As Integer)
                m_lLspNr = value
            End Set
        End Property


        ''' <summary>
        ''' Reading returns the live array, so writing an element through it changes this instance;
        ''' assigning needs exactly two elements, and a three-element array throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property eFalzTiefe() As Single()
            Get
                Return m_eFalzTiefe
            End Get

            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_eFalzTiefe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Copies values in rather than keeping the caller's array, so later edits to that
                ' array do not reach this instance.
                Array.Copy(value, m_eFalzTiefe, value.Length)
            End Set
        End Property


        Public Property sFalzTiefeWechsel() As String()
            Get
                Return m_sFalzTiefeWechsel
            End Get

            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_sFalzTiefeWechsel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_sFalzTiefeWechsel, value.Length)
            End Set
        End Property
#End Region


#Region "Public Constructors"
        Public Sub New()
            ' The getters return the backing arrays, so these calls work on this instance's own
            ' storage.
            Utility.Initialize(Of Single)(eFalzTiefe, 0.0F)
            Utility.Initialize(Of String)(sFalzTiefeWechsel, String.Empty)
        End Sub
#End Region


#Region "Public Methods"
        Public Function Clone() As FalztiefeLSP Implements ISimpleCloneable(Of FalztiefeLSP).Clone
            Dim result As New FalztiefeLSP

            result.lLspNr = lLspNr
            ' The getter on result returns result's own array, so the copy and the source end up
            ' with separate arrays.
            Array.Copy(eFalzTiefe, result.eFalzTiefe, eFalzTiefe.Length)
            Utility.Clone(sFalzTiefeWechsel, result.sFalzTiefeWechsel)

            Return result
        End Function
#End Region

    End Class
End Namespace
