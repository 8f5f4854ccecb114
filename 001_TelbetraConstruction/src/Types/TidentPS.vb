' Holds five Short values and one Boolean with plain get/set access and copies them in Clone. It
' has no serialization, and no setter checks a range, so every Short starts at 0 and takes any
' value, while bProfileUebernehmen starts False.
Option Strict On
Option Explicit On
Option Infer Off 

Namespace Types

    Public NotInheritable Class TidentPS
        Implements ISimpleCloneable(Of TidentPS)

#Region "Memberdeklarationen"

        Private m_pnr1 As Short
        Private m_iLage1 As Short
        Private m_pnr2 As Short
        Private m_iLage2 As Short
        Private m_iLageDurchLR As Short
        Private m_bProfileUebernehmen As Boolean

#End Region

#Region "Methoden"

        ''' <summary>
        ''' No setup is needed, since every field is a value type with a usable default.
        ''' </summary>
        Public Sub New()
            ' nothing to do
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property pnr1() As Short
            Get
                Return m_pnr1
            End Get
            Set(ByVal Value As Short)
                m_pnr1 = Value
            End Set
        End Property

        Public Property iLage1() As Short
            Get
                Return m_iLage1
            End Get
            Set(ByVal Value As Short)
                m_iLage1 = Value
            End Set
        End Property

        Public Property pnr2() As Short
            Get
                Return m_pnr2
            End Get
            Set(ByVal Value As Short)
                m_pnr2 = Value
            End Set
        End Property

        Public Property iLage2() As Short
            Get
                Return m_iLage2
            End Get
            Set(ByVal Value As Short)
                m_iLage2 = Value
            End Set
        End Property

        ''' <summary>
        ''' iLageDurchLR has no 1/2 counterpart and is set independently of iLage1 and iLage2.
        ''' </summary>
        Public Property iLageDurchLR() As Short
            Get
                Return m_iLageDurchLR
            End Get
            Set(ByVal Value As Short)
                m_iLageDurchLR = Value
            End Set
        End Property

        Public Property bProfileUebernehmen() As Boolean
            Get
                Return m_bProfileUebernehmen
            End Get
            Set(ByVal Value As Boolean)
                m_bProfileUebernehmen = Value
            End Set
        End Property

#End Region

#Region "ISimpleCloneable(Of TidentPS) Member"

        ''' <summary>
        ''' Assignment copies each value type completely, so the copy and the source never share
        ''' state; a new field must be added here too, or the copy keeps its default.
        ''' </summary>
        Public Function Clone() As TidentPS Implements ISimpleCloneable(Of TidentPS).Clone
            Dim copy As New TidentPS
            copy.pnr1 = Me.pnr1
            copy.iLage1 = Me.iLage1
            copy.pnr2 = Me.pnr2
            copy.iLage2 = Me.iLage2
            copy.iLageDurchLR = Me.iLageDurchLR
            copy.bProfileUebernehmen = Me.bProfileUebernehmen

            Return copy
        End Function

#End Region

    End Class

End Namespace
