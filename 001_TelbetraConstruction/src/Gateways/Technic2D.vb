Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Gateways.Technic2D
    ''' <summary>
    ''' Technical master data of the application server: add-on units (blinds, insect screens),
    ''' construction references, print texts, user rights and the like.
    ''' </summary>
    Public Interface ITechnic2DGateway
        ''' <summary>
        ''' The fourteen operations span four request namespaces: ConstructionData, BasicData,
        ''' DoorGenerator and Pricing. The implementation below sends all of them to the same
        ''' service.
        ''' </summary>
        Function GetAdditionalUnitSystem(request As ConstructionData.GetAdditionalUnitSystemRequest) As ConstructionData.GetAdditionalUnitSystemResult
        Function GetAdditionalUnitSystemDesignList(request As ConstructionData.GetAdditionalUnitSystemDesignListRequest) As ConstructionData.GetAdditionalUnitSystemDesignListResult
        Function GetAdditionalUnitSystemDesign(request As ConstructionData.GetAdditionalUnitSystemDesignRequest) As ConstructionData.GetAdditionalUnitSystemDesignResult
        Function GetAdditionalUnitApplianceList(request As ConstructionData.GetAdditionalUnitApplianceListRequest) As ConstructionData.GetAdditionalUnitApplianceListResult
        Function GetAdditionalUnitAppliance(request As ConstructionData.GetAdditionalUnitApplianceRequest) As ConstructionData.GetAdditionalUnitApplianceResult
        Function GetAdditionalUnitColor(request As ConstructionData.GetAdditionalUnitColorRequest) As ConstructionData.GetAdditionalUnitColorResult
        Function GetConstructionReferenceList(request As ConstructionData.GetConstructionReferenceListRequest) As ConstructionData.GetConstructionReferenceListResult
        Function GetPrintText(request As BasicData.GetPrintTextRequest) As BasicData.GetPrintTextResult
        Function GetUserRights(request As BasicData.GetUserRightsRequest) As BasicData.GetUserRightsResult
        Function GetUserGroup(request As BasicData.GetUserGroupRequest) As BasicData.GetUserGroupResult
        Function GetBasicDataSystem(request As BasicData.GetBasicDataSystemRequest) As BasicData.GetBasicDataSystemResult
        Function GetBasicDataUser(request As BasicData.GetBasicDataUserRequest) As BasicData.GetBasicDataUserResult
        ''' <summary>
        ''' The operation keeps a German name in an otherwise English set, and the implementation
        ''' passes that name to the channel exactly as written.
        ''' </summary>
        Function GetTFEinstellungsDaten(request As DoorGenerator.GetTFEinstellungsDatenRequest) As DoorGenerator.GetTFEinstellungsDatenResult
        Function SelectPriceContainer(request As Pricing.SelectPriceContainerRequest) As Pricing.SelectPriceContainerResult
    End Interface

    ''' <summary>
    ''' Each method passes m_Channel.Call three things: s_Name, the operation name as a string
    ''' literal, and the request unchanged. It returns the value typed for that operation. There is
    ''' no caching, validation or error handling here, so exceptions from the channel reach the
    ''' caller. The class is Friend, so outside code uses it only through ITechnic2DGateway.
    ''' </summary>
    Friend NotInheritable Class Technic2DGateway
        Implements ITechnic2DGateway

        ''' <summary>
        ''' This service name is shared by all fourteen calls of this class.
        ''' </summary>
        Private Const s_Name As String = "Technic2D"
        ''' <summary>
        ''' The channel is assigned once by the constructor, without any check, and never replaced.
        ''' </summary>
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetAdditionalUnitSystem(request As ConstructionData.GetAdditionalUnitSystemRequest) As ConstructionData.GetAdditionalUnitSystemResult Implements ITechnic2DGateway.GetAdditionalUnitSystem
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitSystemResult)(s_Name, "GetAdditionalUnitSystem", request)
        End Function

        Public Function GetAdditionalUnitSystemDesignList(request As ConstructionData.GetAdditionalUnitSystemDesignListRequest) As ConstructionData.GetAdditionalUnitSystemDesignListResult Implements ITechnic2DGateway.GetAdditionalUnitSystemDesignList
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitSystemDesignListResult)(s_Name, "GetAdditionalUnitSystemDesignList", request)
        End Function

        Public Function GetAdditionalUnitSystemDesign(request As ConstructionData.GetAdditionalUnitSystemDesignRequest) As ConstructionData.GetAdditionalUnitSystemDesignResult Implements ITechnic2DGateway.GetAdditionalUnitSystemDesign
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitSystemDesignResult)(s_Name, "GetAdditionalUnitSystemDesign", request)
        End Function

        Public Function GetAdditionalUnitApplianceList(request As ConstructionData.GetAdditionalUnitApplianceListRequest) As ConstructionData.GetAdditionalUnitApplianceListResult Implements ITechnic2DGateway.GetAdditionalUnitApplianceList
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitApplianceListResult)(s_Name, "GetAdditionalUnitApplianceList", request)
        End Function

        Public Function GetAdditionalUnitAppliance(request As ConstructionData.GetAdditionalUnitApplianceRequest) As ConstructionData.GetAdditionalUnitApplianceResult Implements ITechnic2DGateway.GetAdditionalUnitAppliance
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitApplianceResult)(s_Name, "GetAdditionalUnitAppliance", request)
        End Function

        Public Function GetAdditionalUnitColor(request As ConstructionData.GetAdditionalUnitColorRequest) As ConstructionData.GetAdditionalUnitColorResult Implements ITechnic2DGateway.GetAdditionalUnitColor
            Return m_Channel.Call(Of ConstructionData.GetAdditionalUnitColorResult)(s_Name, "GetAdditionalUnitColor", request)
        End Function

        Public Function GetConstructionReferenceList(request As ConstructionData.GetConstructionReferenceListRequest) As ConstructionData.GetConstructionReferenceListResult Implements ITechnic2DGateway.GetConstructionReferenceList
            Return m_Channel.Call(Of ConstructionData.GetConstructionReferenceListResult)(s_Name, "GetConstructionReferenceList", request)
        End Function

        Public Function GetPrintText(request As BasicData.GetPrintTextRequest) As BasicData.GetPrintTextResult Implements ITechnic2DGateway.GetPrintText
            Return m_Channel.Call(Of BasicData.GetPrintTextResult)(s_Name, "GetPrintText", request)
        End Function

        Public Function GetUserRights(request As BasicData.GetUserRightsRequest) As BasicData.GetUserRightsResult Implements ITechnic2DGateway.GetUserRights
            Return m_Channel.Call(Of BasicData.GetUserRightsResult)(s_Name, "GetUserRights", request)
        End Function

        Public Function GetUserGroup(request As BasicData.GetUserGroupRequest) As BasicData.GetUserGroupResult Implements ITechnic2DGateway.GetUserGroup
            Return m_Channel.Call(Of BasicData.GetUserGroupResult)(s_Name, "GetUserGroup", request)
        End Function

        Public Function GetBasicDataSystem(request As BasicData.GetBasicDataSystemRequest) As BasicData.GetBasicDataSystemResult Implements ITechnic2DGateway.GetBasicDataSystem
            Return m_Channel.Call(Of BasicData.GetBasicDataSystemResult)(s_Name, "GetBasicDataSystem", request)
        End Function

        Public Function GetBasicDataUser(request As BasicData.GetBasicDataUserRequest) As BasicData.GetBasicDataUserResult Implements ITechnic2DGateway.GetBasicDataUser
            Return m_Channel.Call(Of BasicData.GetBasicDataUserResult)(s_Name, "GetBasicDataUser", request)
        End Function

        Public Function GetTFEinstellungsDaten(request As DoorGenerator.GetTFEinstellungsDatenRequest) As DoorGenerator.GetTFEinstellungsDatenResult Implements ITechnic2DGateway.GetTFEinstellungsDaten
            Return m_Channel.Call(Of DoorGenerator.GetTFEinstellungsDatenResult)(s_Name, "GetTFEinstellungsDaten", request)
        End Function

        Public Function SelectPriceContainer(request As Pricing.SelectPriceContainerRequest) As Pricing.SelectPriceContainerResult Implements ITechnic2DGateway.SelectPriceContainer
            Return m_Channel.Call(Of Pricing.SelectPriceContainerResult)(s_Name, "SelectPriceContainer", request)
        End Function

    End Class
End Namespace

Namespace Gateways.Technic2D.ConstructionData

    ''' <summary>
    ''' A look-up of an add-on unit's master data: unit (0 blind, 1 insect screen), system, languages.
    ''' </summary>
    Public MustInherit Class AdditionalUnitRequest
        Inherits GatewayRequest

        ''' <summary>
        ''' The five values are stored unchecked. Unit is a plain Integer, so any number, not only
        ''' the two codes listed above, is passed on. Both LanguageKey and Language are carried, and
        ''' nothing here decides between them.
        ''' </summary>
        Protected Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String)
            Me.Id = id
            Me.Unit = unit
            Me.System = system
            Me.LanguageKey = languageKey
            Me.Language = language
        End Sub

        Public Property Id As Id
        Public Property Unit As Integer
        Public Property System As String
        Public Property LanguageKey As String
        Public Property Language As String
    End Class

    Public Class GetAdditionalUnitSystemRequest
        Inherits AdditionalUnitRequest
        ''' <summary>
        ''' This request, the design-list request and the appliance-list request have identical
        ''' constructors and add no fields. Only the type differs, and it decides which gateway
        ''' method accepts the request.
        ''' </summary>
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String)
            MyBase.New(id, unit, system, languageKey, language)
        End Sub
    End Class

    Public Class GetAdditionalUnitSystemDesignListRequest
        Inherits AdditionalUnitRequest
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String)
            MyBase.New(id, unit, system, languageKey, language)
        End Sub
    End Class

    Public Class GetAdditionalUnitApplianceListRequest
        Inherits AdditionalUnitRequest
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String)
            MyBase.New(id, unit, system, languageKey, language)
        End Sub
    End Class

    Public Class GetAdditionalUnitSystemDesignRequest
        Inherits AdditionalUnitRequest
        ''' <summary>
        ''' SystemDesign is the one key added to the shared five. The Appliance and Color requests
        ''' below follow the same pattern, each with its own extra key.
        ''' </summary>
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String, systemDesign As String)
            MyBase.New(id, unit, system, languageKey, language)
            Me.SystemDesign = systemDesign
        End Sub
        Public Property SystemDesign As String
    End Class

    Public Class GetAdditionalUnitApplianceRequest
        Inherits AdditionalUnitRequest
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String, appliance As String)
            MyBase.New(id, unit, system, languageKey, language)
            Me.Appliance = appliance
        End Sub
        Public Property Appliance As String
    End Class

    Public Class GetAdditionalUnitColorRequest
        Inherits AdditionalUnitRequest
        Public Sub New(id As Id, unit As Integer, system As String, languageKey As String, language As String, color As String)
            MyBase.New(id, unit, system, languageKey, language)
            Me.Color = color
        End Sub
        Public Property Color As String
    End Class

    Public Class GetConstructionReferenceListRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' This request inherits GatewayRequest directly, not AdditionalUnitRequest, so it has no
        ''' Unit, System or language fields. It is keyed only by Id, GuiKey and FileName.
        ''' </summary>
        Public Sub New(id As Id, guiKey As String, fileName As String)
            Me.Id = id
            Me.GuiKey = guiKey
            Me.FileName = fileName
        End Sub
        Public Property Id As Id
        Public Property GuiKey As String
        Public Property FileName As String
    End Class

    ''' <summary>
    ''' Short term and the two descriptions every add-on unit record has.
    ''' </summary>
    Public MustInherit Class AdditionalUnitOut
        ''' <summary>
        ''' This is the shared base of the single-record results and list entries below, but not of
        ''' ConstructionReferenceOut, which declares the same three properties itself.
        ''' </summary>
        Public Property ShortTerm As String
        Public Property Description1 As String
        Public Property Description2 As String
    End Class

    Public Class GetAdditionalUnitSystemResult
        Inherits AdditionalUnitOut
        ''' <summary>
        ''' This result inherits AdditionalUnitOut, so it is itself the record, unlike the list
        ''' results, which wrap arrays. Default is bracketed because it is a reserved word in Visual
        ''' Basic.
        ''' </summary>
        Public Property [Default] As Integer
        ''' <summary>
        ''' The four flags are plain Booleans, so an unset flag reads False.
        ''' </summary>
        Public Property HatchingPositionTable As Boolean
        Public Property HatchingList As Boolean
        Public Property ApplianceSketchPositionTable As Boolean
        Public Property ApplianceSketchList As Boolean
    End Class

    Public Class GetAdditionalUnitSystemDesignResult
        Inherits AdditionalUnitOut
        Public Property PriceFormula As String
        Public Property DimensioningBasis As Integer
        ''' <summary>
        ''' The size limits and corrections are nullable, so an absent limit stays Nothing.
        ''' DimensioningBasis, Hatching and Group are plain Integers and read 0 when unset.
        ''' </summary>
        Public Property MinimumWidth As Double?
        Public Property MaximumWidth As Double?
        Public Property MinimumHeight As Double?
        Public Property MaximumHeight As Double?
        Public Property MaximumArea As Double?
        Public Property CorrectionDimensionTop As Double?
        Public Property CorrectionDimensionBottom As Double?
        Public Property CorrectionDimensionLeft As Double?
        Public Property CorrectionDimensionRight As Double?
        Public Property CorrectionDimensionHandleSide As Double?
        Public Property Hatching As Integer
        Public Property Sketch As String
        Public Property Group As Integer
        Public Property ArticleNumber As String
        Public Property Formula As String
    End Class

    Public Class AdditionalUnitSystemDesignOut
        Inherits AdditionalUnitOut
        ''' <summary>
        ''' List entries carry DimensioningBasis as Integer?, while the full design result has it as
        ''' a plain Integer. The same field can therefore be Nothing in the list but not in the full
        ''' record.
        ''' </summary>
        Public Property Active As Integer?
        Public Property DimensioningBasis As Integer?
    End Class

    Public Class GetAdditionalUnitSystemDesignListResult
        Public Property SystemDesigns As AdditionalUnitSystemDesignOut()

        ''' <summary>
        ''' This returns the SystemDesigns array itself, not a copy, and Nothing if it was never
        ''' set. GetAppliances, GetReferences and GetTexte work the same way.
        ''' </summary>
        Public Function GetSystemDesigns() As AdditionalUnitSystemDesignOut()
            Return SystemDesigns
        End Function
    End Class

    Public Class GetAdditionalUnitApplianceResult
        Inherits AdditionalUnitOut
        Public Property PriceFormula As String
        ''' <summary>
        ''' Unlike the design result, these limits are non-nullable Doubles. A value that was never
        ''' assigned reads 0 and cannot be told apart from a real 0.
        ''' </summary>
        Public Property MaximumWidth As Double
        Public Property MaximumHeight As Double
        Public Property MaximumArea As Double
        Public Property CorrectionDimension As Double
        Public Property Sketch As String
        Public Property SketchWidth As Integer
        Public Property SketchHeight As Integer
        Public Property SketchPosition As Integer
        Public Property Group As Integer
        Public Property ArticleNumber As String
        Public Property Formula As String
    End Class

    ''' <summary>
    ''' A list entry has only the inherited short term and descriptions. The price, size, sketch and
    ''' formula fields exist only on GetAdditionalUnitApplianceResult.
    ''' </summary>
    Public Class AdditionalUnitApplianceOut
        Inherits AdditionalUnitOut
    End Class

    Public Class GetAdditionalUnitApplianceListResult
        Public Property Appliances As AdditionalUnitApplianceOut()

        Public Function GetAppliances() As AdditionalUnitApplianceOut()
            Return Appliances
        End Function
    End Class

    Public Class GetAdditionalUnitColorResult
        Inherits AdditionalUnitOut
        Public Property PriceFormula As String
        Public Property ColorNumber As String
        ''' <summary>
        ''' Red, Green and Blue are Integer? here, while RGBOut in the StdRollladen gateway holds
        ''' strings. ColorGroup is a plain Integer.
        ''' </summary>
        Public Property Red As Integer?
        Public Property Green As Integer?
        Public Property Blue As Integer?
        Public Property ColorGroup As Integer
        Public Property ArticleNumber As String
        Public Property Formula As String
    End Class

    Public Class ConstructionReferenceOut
        Public Property ShortTerm As String
        Public Property Description1 As String
        Public Property Description2 As String
        ''' <summary>
        ''' SingleClosure is the only nullable flag. The other Booleans read False when unset, and
        ''' Width and Height are nullable Doubles.
        ''' </summary>
        Public Property SingleClosure As Boolean?
        Public Property Reference As Integer
        Public Property Selection As Integer
        Public Property [Default] As Integer
        Public Property DefaultDeliveryKind As Integer
        Public Property OutsideDimension As Boolean
        Public Property ClearDimension As Boolean
        Public Property Filler As Boolean
        Public Property Attachment As Boolean
        Public Property Shutterbox As Boolean
        Public Property GlassDimensions As Boolean
        Public Property GlassClearance As Boolean
        Public Property FittingDiscount As Boolean
        Public Property Width As Double?
        Public Property Height As Double?
    End Class

    Public Class GetConstructionReferenceListResult
        Public Property References As ConstructionReferenceOut()

        Public Function GetReferences() As ConstructionReferenceOut()
            Return References
        End Function
    End Class

End Namespace

Namespace Gateways.Technic2D.BasicData

    Public Class GetPrintTextIn
        ''' <summary>
        ''' Each instance is one key triple for one requested print text. GetPrintTextRequest sends
        ''' an array of them, so several texts can be requested in one call.
        ''' </summary>
        Public Sub New(printKey As String, keyShortTerm As String, additionalKey As String)
            Me.PrintKey = printKey
            Me.KeyShortTerm = keyShortTerm
            Me.AdditionalKey = additionalKey
        End Sub
        Public Property PrintKey As String
        Public Property KeyShortTerm As String
        Public Property AdditionalKey As String
    End Class

    Public Class GetPrintTextRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' The Texts array is stored as passed, not copied. Changing its elements after
        ''' construction therefore changes the request too.
        ''' </summary>
        Public Sub New(language As String, fileSelection As String, fileName As String, fileId As String, texts As GetPrintTextIn())
            Me.Language = language
            Me.FileSelection = fileSelection
            Me.FileName = fileName
            Me.FileId = fileId
            Me.Texts = texts
        End Sub
        Public Property Language As String
        Public Property FileSelection As String
        Public Property FileName As String
        Public Property FileId As String
        Public Property Texts As GetPrintTextIn()
    End Class

    Public Class PrintTextOut
        Public Property PrintText1 As String
        Public Property PrintText2 As String
    End Class

    Public Class GetPrintTextResult
        ''' <summary>
        ''' Each PrintTextOut holds two text fields, and nothing in this file pairs result entries
        ''' with the request's Texts.
        ''' </summary>
        Public Property Texte As PrintTextOut()

        Public Function GetTexte() As PrintTextOut()
            Return Texte
        End Function
    End Class

    Public Class GetUserRightsRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' AllRights is passed as given. The result's four flags are nullable, so each right can
        ''' come back as Nothing as well as True or False.
        ''' </summary>
        Public Sub New(userId As Id, userName As String, allRights As Boolean)
            Me.UserId = userId
            Me.UserName = userName
            Me.AllRights = allRights
        End Sub
        Public Property UserId As Id
        Public Property UserName As String
        Public Property AllRights As Boolean
    End Class

    Public Class GetUserRightsResult
        Public Property EControl As Boolean?
        Public Property Fitting As Boolean?
        Public Property WindowShapes As Boolean?
        Public Property LabelListsWorkPreparation As Boolean?
    End Class

    Public Class GetUserGroupRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' This request carries the same identity pair as GetUserRightsRequest, without the
        ''' AllRights switch. Its result is a single plain Integer group.
        ''' </summary>
        Public Sub New(userId As Id, userName As String)
            Me.UserId = userId
            Me.UserName = userName
        End Sub
        Public Property UserId As Id
        Public Property UserName As String
    End Class

    Public Class GetUserGroupResult
        Public Property UserGroup As Integer
    End Class

    ''' <summary>
    ''' Like GetTimeStampRequest, this request adds no fields, so the implicit parameterless
    ''' constructor is all a call needs.
    ''' </summary>
    Public Class GetBasicDataSystemRequest
        Inherits GatewayRequest
    End Class

    Public Class GetBasicDataSystemResult
    End Class

    Public Class GetBasicDataUserRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Only the user name is sent. Unlike the rights and group requests, this request carries
        ''' no UserId.
        ''' </summary>
        Public Sub New(userName As String)
            Me.UserName = userName
        End Sub
        Public Property UserName As String
    End Class

    Public Class GetBasicDataUserResult
    End Class

End Namespace

Namespace Gateways.Technic2D.DoorGenerator

    Public Class GetTFEinstellungsDatenRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Supplier is the only key this request carries.
        ''' </summary>
        Public Sub New(supplier As String)
            Me.Supplier = supplier
        End Sub
        Public Property Supplier As String
    End Class

    Public Class GetTFEinstellungsDatenResult
    End Class

End Namespace

Namespace Gateways.Technic2D.Pricing

    Public Class SelectPriceContainerRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Material is the only key this request sends.
        ''' </summary>
        Public Sub New(material As String)
            Me.Material = material
        End Sub
        Public Property Material As String
    End Class

    Public Class SelectPriceContainerResult
    End Class

End Namespace
