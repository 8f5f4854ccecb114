' Holds six independent Short values with plain get/set access and copies them one by one in
' Clone. No setter checks a range, so any Short, negatives included, is stored as given, and every
' field starts at 0.
Option Strict On
Option Explicit On
Option Infer Off 

Namespace Types

    Public NotInheritable Class TIdentifizierung
        Implements ISimpleCloneable(Of TIdentifizierung)

#Region "Memberdeklarationen"

        ''' <summary>
        ''' Durchlauf
        ''' </summary>
        Private m_iDurchlauf As Short

        ''' <summary>
        ''' Element
        ''' </summary>
        Private m_iElement As Short

        ''' <summary>
        ''' Feld alt
        ''' </summary>
        Private m_iFeld As Short

        ''' <summary>
        ''' Feld neu
        ''' </summary>
        Private m_iFeldNeu As Short

        ''' <summary>
        ''' Glas alt
        ''' </summary>
        Private m_iGlas As Short

        ''' <summary>
        ''' Glas neu
        ''' </summary>
        Private m_iGlasNeu As Short

#End Region

#Region "Methoden"

        ''' <summary>
        ''' Nothing to set up: all six fields are value types and start at 0 on their own.
        ''' </summary>
        Public Sub New()
            ' nothing to do
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property iDurchlauf() As Short
            Get
                Return m_iDurchlauf
            End Get
            Set(ByVal Value As Short)
                m_iDurchlauf = Value
            End Set
        End Property

        Public Property iElement() As Short
            Get
                Return m_iElement
            End Get
            Set(ByVal Value As Short)
                m_iElement = Value
            End Set
        End Property

        ''' <summary>
        ''' iFeld and iFeldNeu, like iGlas and iGlasNeu, are separate fields; setting one of a pair
        ''' leaves the other unchanged.
        ''' </summary>
        Public Property iFeld() As Short
            Get
                Return m_iFeld
            End Get
            Set(ByVal Value As Short)
                m_iFeld = Value
            End Set
        End Property

        Public Property iFeldNeu() As Short
            Get
                Return m_iFeldNeu
            End Get
            Set(ByVal Value As Short)
                m_iFeldNeu = Value
            End Set
        End Property

        Public Property iGlas() As Short
            Get
                Return m_iGlas
            End Get
            Set(ByVal Value As Short)
                m_iGlas = Value
            End Set
        End Property

        Public Property iGlasNeu() As Short
            Get
                Return m_iGlasNeu
            End Get
            Set(ByVal Value As Short)
                m_iGlasNeu = Value
            End Set
        End Property

#End Region

#Region "ISimpleCloneable(Of TIdentifizierung) Member"

        ''' <summary>
        ''' Because every member is a Short, copying by assignment already gives a fully independent
        ''' copy; a field added later must be added here too, or the copy keeps its default of 0.
        ''' </summary>
        Public Function Clone() As TIdentifizierung Implements ISimpleCloneable(Of TIdentifizierung).Clone
            Dim copy As New TIdentifizierung
            copy.iDurchlauf = Me.iDurchlauf
            copy.iElement = Me.iElement
            copy.iFeld = Me.iFeld
            copy.iFeldNeu = Me.iFeldNeu
            copy.iGlas = Me.iGlas
            copy.iGlasNeu = Me.iGlasNeu

            Return copy
        End Function

#End Region

    End Class

End Namespace
