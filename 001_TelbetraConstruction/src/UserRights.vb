' Holds four feature rights of the current user, read from the user-rights service when the
' singleton base raises its Create event. The setters are private and Load is the only place that
' assigns them, so the values stay as loaded for the life of the instance.
Imports Telbetra.Framework
Imports Telbetra.Construction.Services.Outgoing

''' <summary>
''' Erzeugt über den Controlcenter die Userrechte
''' </summary>
Public Class UserRights
    Inherits Singleton(Of UserRights)

    Private m_EControl As Boolean
    Private m_Fitting As Boolean
    Private m_WindowShapes As Boolean
    Private m_LabelListsWorkPreparation As Boolean

    ''' <summary>
    ''' The constructor is private, so instances come only through the Singleton base.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Property EControl As Boolean
        Get
            Return m_EControl
        End Get
        Private Set(value As Boolean)
            m_EControl = value
        End Set
    End Property

    Public Property Fitting As Boolean
        Get
            Return m_Fitting
        End Get
        Private Set(value As Boolean)
            m_Fitting = value
        End Set
    End Property

    Public Property WindowShapes As Boolean
        Get
            Return m_WindowShapes
        End Get
        Private Set(value As Boolean)
            m_WindowShapes = value
        End Set
    End Property

    Public Property LabelListsWorkPreparation As Boolean
        Get
            Return m_LabelListsWorkPreparation
        End Get
        Private Set(value As Boolean)
            m_LabelListsWorkPreparation = value
        End Set
    End Property

    Private Sub Load(sender As Object, args As EventArgs) Handles MyBase.Create

        ' The service is called once per created instance, inside the Create handler.
        Dim Result = GetUserRightsService.Execute()

        ' GetValueOrDefault turns a missing right into False, so a right the service leaves unset
        ' counts as not granted.
        EControl = Result.EControl.GetValueOrDefault
        Fitting = Result.Fitting.GetValueOrDefault
        WindowShapes = Result.WindowShapes.GetValueOrDefault
        LabelListsWorkPreparation = Result.LabelListsWorkPreparation.GetValueOrDefault

    End Sub

End Class
