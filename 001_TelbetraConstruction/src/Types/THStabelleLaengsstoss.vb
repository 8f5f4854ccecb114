' Holds a record of a Short, two free-length strings and a two-element String array. Clone
' produces an independent copy. Neither string property can become Nothing: both start as
' String.Empty and their setters reject Nothing.
Namespace Types

    Public NotInheritable Class THStabelleLaengsstoss
        Implements ISimpleCloneable(Of THStabelleLaengsstoss)

        Private m_iVerw As Short
        Private m_sQuer As String = String.Empty
        Private m_sTypen As String = String.Empty
        ''' <summary>
        ''' Upper bound 1, so two elements. The setter keeps that size fixed.
        ''' </summary>
        Private m_sEndProfil(1) As String

        Public Sub New()
            ' Gives the two elements String.Empty in place of the Nothing that VB leaves in a new
            ' String array.
            Initialize(sEndProfil, String.Empty)
        End Sub

        Public Property iVerw As Short
            Get
                Return m_iVerw
            End Get
            Set(ByVal value As Short)
                m_iVerw = value
            End Set
        End Property

        Public Property sQuer As String
            Get
                Return m_sQuer
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sQuer = value
            End Set
        End Property

        Public Property sTypen As String
            Get
                Return m_sTypen
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sTypen = value
            End Set
        End Property

        Public Property sEndProfil As String()
            Get
                Return m_sEndProfil
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A value of another length, for example one element, throws. A matching one is
                ' copied into the existing array, which is never replaced.
                If m_sEndProfil.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sEndProfil, value.Length)
            End Set
        End Property

        Public Function Clone() As THStabelleLaengsstoss Implements ISimpleCloneable(Of THStabelleLaengsstoss).Clone
            Dim _returnValue As New THStabelleLaengsstoss
            _returnValue.iVerw = Me.iVerw
            ' .NET strings are immutable, so sharing the references between original and clone is
            ' enough.
            _returnValue.sQuer = Me.sQuer
            _returnValue.sTypen = Me.sTypen
            ' Writes into the clone's own array, returned live by its getter, so the length check
            ' in the setter is bypassed.
            Utility.Clone(Me.sEndProfil, _returnValue.sEndProfil)
            Return _returnValue
        End Function
    End Class

End Namespace
