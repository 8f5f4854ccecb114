' Holds pivot coordinates, the eAufX and eAufY pair, two Int16 values and a string, and Clone
' copies them into a fresh instance through an object initializer. No constructor is declared, so
' the class gets the implicit parameterless one, which the initializer uses. Every field except
' sBesBild is a value type, and sBesBild is an immutable string, so the copy shares no mutable
' state with the source.
Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class DatenPivotBerechnung
        Implements ISimpleCloneable(Of DatenPivotBerechnung)

#Region " Constructor "

#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As DatenPivotBerechnung Implements ISimpleCloneable(Of DatenPivotBerechnung).Clone
            ' Each member is set through its property setter. sBesBild passes the setter's Nothing
            ' check because the field starts as String.Empty and never holds Nothing.
            Return New DatenPivotBerechnung With {
             .ePivotX = ePivotX,
             .ePivotY = ePivotY,
             .eAufX = eAufX,
             .eAufY = eAufY,
             .iInfo = iInfo,
             .iLage = iLage,
             .sBesBild = sBesBild
            }
        End Function
#End Region

#Region "Properties"
        Private m_ePivotX As Single
        Public Property ePivotX() As Single
            Get
                Return m_ePivotX
            End Get

            Set(ByVal value As Single)
                m_ePivotX = value
            End Set
        End Property

        Private m_ePivotY As Single
        Public Property ePivotY() As Single
            Get
                Return m_ePivotY
            End Get

            Set(ByVal value As Single)
                m_ePivotY = value
            End Set
        End Property

        ' neue Eigenschaft zur Vermeidung von Rundungsfehlern
        Private m_eAufX As Single
        Public Property eAufX() As Single
            Get
                Return m_eAufX
            End Get

            Set(ByVal value As Single)
                m_eAufX = value
            End Set
        End Property

        ' neue Eigenschaft zur Vermeidung von Rundungsfehlern
        Private m_eAufY As Single
        Public Property eAufY() As Single
            Get
                Return m_eAufY
            End Get

            Set(ByVal value As Single)
                m_eAufY = value
            End Set
        End Property

        Private m_iInfo As Int16
        Public Property iInfo() As Int16
            Get
                Return m_iInfo
            End Get

            Set(ByVal value As Int16)
                m_iInfo = value
            End Set
        End Property

        Private m_iLage As Int16
        Public Property iLage() As Int16
            Get
                Return m_iLage
            End Get

            Set(ByVal value As Int16)
                m_iLage = value
            End Set
        End Property

        Private m_sBesBild As String = String.Empty
        Public Property sBesBild() As String
            Get
                Return m_sBesBild
            End Get

            Set(ByVal value As String)
                ' Rejecting Nothing keeps sBesBild non-null, which Clone depends on when it
                ' assigns the source value through this setter.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBesBild = value
            End Set
        End Property

#End Region

    End Class
End Namespace
