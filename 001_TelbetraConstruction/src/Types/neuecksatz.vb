' Holds one point (ax, ay) with two counts and two fixed-length Short arrays, zutr and nachbar,
' whose lengths never change after construction. Array setters copy element values into the
' existing arrays, and Clone copies everything into a fresh instance.
Namespace Types
Public NotInheritable Class neuecksatz
    Implements ISimpleCloneable(Of neuecksatz)

#Region "Konstruktor/Destruktor"

    ''' <summary>
    ''' Passes both arrays to Utility.Initialize with 0S right after creation, so a new instance
    ''' starts from a defined array state.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(zutr, 0S)
        Utility.Initialize(nachbar, 0S)
    End Sub

#End Region

#Region "Neuecksatz Properties"

    Public Property ax() As Single
        Get
            Return m_ax
        End Get
        Set(ByVal value As Single)
            m_ax = value
        End Set
    End Property

    Public Property ay() As Single
        Get
            Return m_ay
        End Get
        Set(ByVal value As Single)
            m_ay = value
        End Set
    End Property

    Public Property anzseiten() As Short
        Get
            Return m_anzseiten
        End Get
        Set(ByVal value As Short)
            m_anzseiten = value
        End Set
    End Property

    Public Property zutr() As Short()
        Set(ByVal value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The lengths must match exactly: 15 elements here and 16 for nachbar. The values are
            ' copied in, so the stored array object stays the same. The getter returns that
            ' internal array, so callers can change elements directly.
            If m_zutr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_zutr, value.Length)
        End Set
        Get
            Return m_zutr
        End Get
    End Property

    Public Property anznachbar() As Short
        Get
            Return m_anznachbar
        End Get
        Set(ByVal value As Short)
            m_anznachbar = value
        End Set
    End Property

    Public Property nachbar() As Short()
        Set(ByVal value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_nachbar.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_nachbar, value.Length)
        End Set
        Get
            Return m_nachbar
        End Get
    End Property

#End Region

#Region "Neuecksatz Member Variables"

    Private m_ax As Single
    Private m_ay As Single
    Private m_anzseiten As Short
    ''' <summary>
    ''' VB declares upper bounds, so m_zutr has 15 elements (0 to 14) and m_nachbar has 16 (0 to
    ''' 15).
    ''' </summary>
    Private m_zutr(14) As Short
    Private m_anznachbar As Short
    Private m_nachbar(15) As Short

#End Region

#Region "Methoden"

    Public Function Clone() As neuecksatz Implements ISimpleCloneable(Of neuecksatz).Clone
        Dim result As New neuecksatz

        result.ax = ax
        result.ay = ay
        result.anzseiten = anzseiten
        ' Copies straight into the new instance's own arrays through its getters, skipping the
        ' length checks because both sides come from the same declarations.
        Array.Copy(zutr, result.zutr, zutr.Length)
        result.anznachbar = anznachbar
        Array.Copy(nachbar, result.nachbar, nachbar.Length)

        Return result
    End Function

#End Region

End Class
End Namespace
