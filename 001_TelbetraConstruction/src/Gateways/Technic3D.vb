Namespace Gateways.Technic3D
    ''' <summary>
    ''' The 3D/CAD and fitting module of the application server: sketches, fitting templates and
    ''' the fitting analysis.
    ''' </summary>
    Public Interface ITechnic3DGateway
        ''' <summary>
        ''' The implementation sends the request through the gateway channel under the module name
        ''' "Technic3D" and the operation name "GetSketch", and returns the channel's result
        ''' unchanged.
        ''' </summary>
        Function GetSketch(request As Cad.GetSketchRequest) As Cad.GetSketchResult
        Function GetSketchSelectionPool(request As Cad.GetSketchSelectionPoolRequest) As Cad.GetSketchSelectionPoolResult
        Function GetFittingTemplate(request As FittingTemplate.FittingTemplateRequest) As FittingTemplate.FittingTemplateResult
        Function AnalysisFitting(request As Fitting.FittingRequest) As Fitting.FittingResult
    End Interface

    ''' <summary>
    ''' Each method makes exactly one call to m_Channel.Call: it passes the fixed module name, an
    ''' operation name written as a string literal equal to the method's own name, and the request,
    ''' and sets the result type through the generic argument. Renaming a method does not change the
    ''' operation string that is sent, so keep the two in step by hand.
    ''' </summary>
    Friend NotInheritable Class Technic3DGateway
        Implements ITechnic3DGateway

        ''' <summary>
        ''' Every call of all four methods uses this module name as the first argument, so changing
        ''' it redirects the whole gateway at once.
        ''' </summary>
        Private Const s_Name As String = "Technic3D"
        ''' <summary>
        ''' Assigned once in the constructor and ReadOnly after that, so a gateway instance stays
        ''' bound to the same channel for its whole life.
        ''' </summary>
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetSketch(request As Cad.GetSketchRequest) As Cad.GetSketchResult Implements ITechnic3DGateway.GetSketch
            Return m_Channel.Call(Of Cad.GetSketchResult)(s_Name, "GetSketch", request)
        End Function

        Public Function GetSketchSelectionPool(request As Cad.GetSketchSelectionPoolRequest) As Cad.GetSketchSelectionPoolResult Implements ITechnic3DGateway.GetSketchSelectionPool
            Return m_Channel.Call(Of Cad.GetSketchSelectionPoolResult)(s_Name, "GetSketchSelectionPool", request)
        End Function

        Public Function GetFittingTemplate(request As FittingTemplate.FittingTemplateRequest) As FittingTemplate.FittingTemplateResult Implements ITechnic3DGateway.GetFittingTemplate
            Return m_Channel.Call(Of FittingTemplate.FittingTemplateResult)(s_Name, "GetFittingTemplate", request)
        End Function

        Public Function AnalysisFitting(request As Fitting.FittingRequest) As Fitting.FittingResult Implements ITechnic3DGateway.AnalysisFitting
            ' "AnalysisFitting" is the operation name sent. FittingResult declares no members, so
            ' callers get an object whose content is not modelled by this class.
            Return m_Channel.Call(Of Fitting.FittingResult)(s_Name, "AnalysisFitting", request)
        End Function

    End Class

    ''' <summary>
    ''' A fitting by its short term, manufacturer and fitting group.
    ''' </summary>
    Public Class FittingKeyIn
        ''' <summary>
        ''' The parameter order here is fitting, manufacturer, fittingGroup. The
        ''' FittingTemplateRequest constructor takes manufacturer, fittingGroup, fitting instead, so
        ''' positional string arguments are easy to swap without any compile error.
        ''' </summary>
        Public Sub New(fitting As String, manufacturer As String, fittingGroup As String)
            Me.Fitting = fitting
            Me.Manufacturer = manufacturer
            Me.FittingGroup = fittingGroup
        End Sub
        Public Property Fitting As String
        Public Property Manufacturer As String
        Public Property FittingGroup As String
    End Class
End Namespace

Namespace Gateways.Technic3D.Cad

    Public Class GetSketchRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Keys stores the caller's array reference and does not copy it, so changes to that array
        ''' after construction show up in the request.
        ''' </summary>
        Public Sub New(language As String, sketchType As String, allSketches As Boolean, keys As String())
            Me.Language = language
            Me.SketchType = sketchType
            Me.AllSketches = allSketches
            Me.Keys = keys
        End Sub
        Public Property Language As String
        Public Property SketchType As String
        Public Property AllSketches As Boolean
        Public Property Keys As String()
    End Class

    Public Class SketchOut
        Public Property Key As String
        Public Property Data As Byte()

        ''' <summary>
        ''' Returns the same array object as Data, not a copy, so writes into the returned bytes
        ''' change the SketchOut itself.
        ''' </summary>
        Public Function GetData() As Byte()
            Return Data
        End Function
    End Class

    Public Class GetSketchResult
        Public Property Sketches As SketchOut()

        ''' <summary>
        ''' Returns the Sketches array itself. It is Nothing unless it has been set.
        ''' </summary>
        Public Function GetSketches() As SketchOut()
            Return Sketches
        End Function
    End Class

    Public Class GetSketchSelectionPoolRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Takes the same fields as GetSketchRequest but has no key list, so it cannot be narrowed
        ''' to particular sketches.
        ''' </summary>
        Public Sub New(language As String, sketchType As String, allSketches As Boolean)
            Me.Language = language
            Me.SketchType = sketchType
            Me.AllSketches = allSketches
        End Sub
        Public Property Language As String
        Public Property SketchType As String
        Public Property AllSketches As Boolean
    End Class

    ''' <summary>
    ''' No members are declared, so a caller cannot read any selection-pool content through this
    ''' type.
    ''' </summary>
    Public Class GetSketchSelectionPoolResult
    End Class

End Namespace

Namespace Gateways.Technic3D.FittingTemplate

    Public Class FittingTemplateRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' IgnoreFittingGroupSelection is Boolean?, so passing Nothing is a third state, separate
        ''' from False, that is carried as it stands.
        ''' </summary>
        Public Sub New(language As String, manufacturer As String, fittingGroup As String, fitting As String, openingType As String, ignoreFittingGroupSelection As Boolean?, keys As FittingKeyIn())
            Me.Language = language
            Me.Manufacturer = manufacturer
            Me.FittingGroup = fittingGroup
            Me.Fitting = fitting
            Me.OpeningType = openingType
            Me.IgnoreFittingGroupSelection = ignoreFittingGroupSelection
            Me.Keys = keys
        End Sub
        Public Property Language As String
        Public Property Manufacturer As String
        Public Property FittingGroup As String
        Public Property Fitting As String
        Public Property OpeningType As String
        Public Property IgnoreFittingGroupSelection As Boolean?
        Public Property Keys As FittingKeyIn()
    End Class

    ''' <summary>
    ''' Unlike FittingKeyIn, this key has no FittingGroup, so a result can only be matched back to a
    ''' request key by fitting and manufacturer.
    ''' </summary>
    Public Class FittingKeyOut
        Public Property Fitting As String
        Public Property Manufacturer As String
    End Class

    Public Class FittingPropertiesOut
        Public Property Key As FittingKeyOut
        Public Property Description As String
        ''' <summary>
        ''' Old, DoorLeaf and NeueStulpRF are nullable, so Nothing has to be handled as its own case
        ''' before the value is treated as True or False.
        ''' </summary>
        Public Property Old As Boolean?
        Public Property DoorLeaf As Boolean?
        Public Property NeueStulpRF As Boolean?
        Public Property OpeningType As String
        Public Property OpeningDirection As String
        Public Property OpeningStop As String
    End Class

    Public Class FittingTemplateResult
        Public Property Properties As FittingPropertiesOut()

        ''' <summary>
        ''' Returns the Properties array itself, shared with the result.
        ''' </summary>
        Public Function GetProperties() As FittingPropertiesOut()
            Return Properties
        End Function
    End Class

End Namespace

Namespace Gateways.Technic3D.Fitting

    ''' <summary>
    ''' The sash data the fitting analysis works on; built by FittingServiceBase.GetInput.
    ''' </summary>
    Public Class FittingRequest
        Inherits GatewayRequest
        Public Sub New(language As String, fittingGroup As String, parameters As FittingAutoParIn())
            Me.Language = language
            Me.FittingGroup = fittingGroup
            Me.Parameters = parameters
        End Sub
        Public Property Language As String
        Public Property FittingGroup As String
        Public Property Parameters As FittingAutoParIn()
    End Class

    Public Class FittingResult
    End Class

    Public Class FittingAutoParPNKeyIn
        Public Sub New(key As String)
            Me.Key = key
        End Sub
        Public Property Key As String
    End Class

    Public Class FittingAutoParValueIn
        Public Sub New(value As String)
            Me.Value = value
        End Sub
        Public Property Value As String
    End Class

    Public Class FittingAutoParIn
        ''' <summary>
        ''' Each parameter can hold both a single Value string and a Values array. The constructor
        ''' stores both as given and does not check which one is filled.
        ''' </summary>
        Public Sub New(key As FittingAutoParPNKeyIn, value As String, values As FittingAutoParValueIn())
            Me.Key = key
            Me.Value = value
            Me.Values = values
        End Sub
        Public Property Key As FittingAutoParPNKeyIn
        Public Property Value As String
        Public Property Values As FittingAutoParValueIn()
    End Class

End Namespace
