Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Gateways.Business
    ''' <summary>
    ''' Business data of the application server: tenant, project folder, articles, units, type
    ''' previews.
    ''' </summary>
    Public Interface IBusinessGateway
        Function GetMandant(request As Common.GetMandantRequest) As Common.GetMandantResult
        Function GetProjektverzeichnis(request As Common.GetProjektverzeichnisRequest) As Common.GetProjektverzeichnisResult
        Function GetBasicUnit(request As Common.GetBasicUnitRequest) As Common.GetBasicUnitResult
        Function GetBasicArticleById(request As Article.GetBasicArticleByIdRequest) As Article.GetBasicArticleByIdResult
        Function GetBasicArticleByItem(request As Article.GetBasicArticleByItemRequest) As Article.GetBasicArticleByItemResult
        Function GetBasicArticleByKey(request As Article.GetBasicArticleByKeyRequest) As Article.GetBasicArticleByKeyResult
        Function GetBasicArticleByPriceTable(request As Article.GetBasicArticleByPriceTableRequest) As Article.GetBasicArticleByPriceTableResult
        Function GetTypePreview(request As Window.GetTypePreviewRequest) As Window.GetTypePreviewResult
    End Interface

    ''' <summary>
    ''' Each method sends its request through m_Channel.Call with the service name s_Name and its
    ''' own name as a string literal, and passes the result class as the type argument. Renaming a
    ''' method does not change the name that is sent, so the literal has to be kept in step by hand.
    ''' </summary>
    Friend NotInheritable Class BusinessGateway
        Implements IBusinessGateway

        ''' <summary>
        ''' All eight calls share this service name, and the interface method names follow it as the
        ''' second argument.
        ''' </summary>
        Private Const s_Name As String = "Business"
        ''' <summary>
        ''' This is set once by the constructor and never replaced. It is not checked for Nothing,
        ''' so a missing channel only shows up as a NullReferenceException on the first gateway
        ''' call.
        ''' </summary>
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetMandant(request As Common.GetMandantRequest) As Common.GetMandantResult Implements IBusinessGateway.GetMandant
            ' GetMandantRequest adds nothing to GatewayRequest, so this call sends only what the
            ' base request holds.
            Return m_Channel.Call(Of Common.GetMandantResult)(s_Name, "GetMandant", request)
        End Function

        Public Function GetProjektverzeichnis(request As Common.GetProjektverzeichnisRequest) As Common.GetProjektverzeichnisResult Implements IBusinessGateway.GetProjektverzeichnis
            Return m_Channel.Call(Of Common.GetProjektverzeichnisResult)(s_Name, "GetProjektverzeichnis", request)
        End Function

        Public Function GetBasicUnit(request As Common.GetBasicUnitRequest) As Common.GetBasicUnitResult Implements IBusinessGateway.GetBasicUnit
            Return m_Channel.Call(Of Common.GetBasicUnitResult)(s_Name, "GetBasicUnit", request)
        End Function

        Public Function GetBasicArticleById(request As Article.GetBasicArticleByIdRequest) As Article.GetBasicArticleByIdResult Implements IBusinessGateway.GetBasicArticleById
            ' The Of type argument decides which result class Call must return. A result class
            ' with the wrong shape is not caught here.
            Return m_Channel.Call(Of Article.GetBasicArticleByIdResult)(s_Name, "GetBasicArticleById", request)
        End Function

        Public Function GetBasicArticleByItem(request As Article.GetBasicArticleByItemRequest) As Article.GetBasicArticleByItemResult Implements IBusinessGateway.GetBasicArticleByItem
            Return m_Channel.Call(Of Article.GetBasicArticleByItemResult)(s_Name, "GetBasicArticleByItem", request)
        End Function

        Public Function GetBasicArticleByKey(request As Article.GetBasicArticleByKeyRequest) As Article.GetBasicArticleByKeyResult Implements IBusinessGateway.GetBasicArticleByKey
            Return m_Channel.Call(Of Article.GetBasicArticleByKeyResult)(s_Name, "GetBasicArticleByKey", request)
        End Function

        Public Function GetBasicArticleByPriceTable(request As Article.GetBasicArticleByPriceTableRequest) As Article.GetBasicArticleByPriceTableResult Implements IBusinessGateway.GetBasicArticleByPriceTable
            Return m_Channel.Call(Of Article.GetBasicArticleByPriceTableResult)(s_Name, "GetBasicArticleByPriceTable", request)
        End Function

        Public Function GetTypePreview(request As Window.GetTypePreviewRequest) As Window.GetTypePreviewResult Implements IBusinessGateway.GetTypePreview
            Return m_Channel.Call(Of Window.GetTypePreviewResult)(s_Name, "GetTypePreview", request)
        End Function

    End Class
End Namespace

Namespace Gateways.Business.Common

    ''' <summary>
    ''' This request has no constructor and no fields of its own, and neither do
    ''' GetBasicArticleByItemRequest and GetBasicArticleByPriceTableRequest.
    ''' </summary>
    Public Class GetMandantRequest
        Inherits GatewayRequest
    End Class

    Public Class GetMandantResult
        ''' <summary>
        ''' Both flags start as False. A result object that has not been filled therefore reads as
        ''' "no new glass master data".
        ''' </summary>
        Public Property NeueGlasStammdaten As Boolean
        Public Property KomplettNeueGlasStammdaten As Boolean
    End Class

    Public Class GetProjektverzeichnisRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' The constructor only sets VorgangNr. The property stays writable, so it can be changed
        ''' or set to Nothing after construction.
        ''' </summary>
        Public Sub New(vorgangNr As String)
            Me.VorgangNr = vorgangNr
        End Sub
        Public Property VorgangNr As String
    End Class

    Public Class GetProjektverzeichnisResult
        Public Property Projektverzeichnis As String
    End Class

    Public Class GetBasicUnitRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' The Id type comes from the Krl32 interop data types import. The request keeps the passed
        ''' value as given.
        ''' </summary>
        Public Sub New(id As Id)
            Me.Id = id
        End Sub
        Public Property Id As Id
    End Class

    ''' <summary>
    ''' This result class, like the ByItem, ByKey and ByPriceTable results, declares no properties.
    ''' Callers can get nothing from it but the object itself.
    ''' </summary>
    Public Class GetBasicUnitResult
    End Class

End Namespace

Namespace Gateways.Business.Article

    Public Class GetBasicArticleByIdRequest
        Inherits GatewayRequest
        Public Sub New(id As Id)
            Me.Id = id
        End Sub
        Public Property Id As Id
    End Class

    Public Class GetBasicArticleByIdResult
        ''' <summary>
        ''' This is the only value the by-id article lookup returns to callers.
        ''' </summary>
        Public Property Key As String
    End Class

    Public Class GetBasicArticleByItemRequest
        Inherits GatewayRequest
    End Class

    Public Class GetBasicArticleByItemResult
    End Class

    Public Class GetBasicArticleByKeyRequest
        Inherits GatewayRequest
        Public Sub New(key As String)
            Me.Key = key
        End Sub
        Public Property Key As String
    End Class

    Public Class GetBasicArticleByKeyResult
    End Class

    Public Class GetBasicArticleByPriceTableRequest
        Inherits GatewayRequest
    End Class

    Public Class GetBasicArticleByPriceTableResult
    End Class

End Namespace

Namespace Gateways.Business.Window

    Public Class GetTypePreviewRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Material is the only input the preview lookup sends.
        ''' </summary>
        Public Sub New(material As String)
            Me.Material = material
        End Sub
        Public Property Material As String
    End Class

    ''' <summary>
    ''' Each preview carries text fields, a price table Id and a raw byte array. None of them is
    ''' checked or filled in here.
    ''' </summary>
    Public Class TypePreviewOut
        Public Property Number As String
        Public Property Description As String
        Public Property ElementId As String
        Public Property PreisPool As String
        Public Property PriceTableId As Id
        Public Property Blob As Byte()

        ''' <summary>
        ''' This returns the same array reference as Blob, not a copy. A caller that changes the
        ''' bytes changes this object, and a preview without data gives Nothing.
        ''' </summary>
        Public Function GetBlob() As Byte()
            Return Blob
        End Function
    End Class

    Public Class GetTypePreviewResult
        Public Property Previews As TypePreviewOut()

        ''' <summary>
        ''' Like GetBlob, this hands out the stored array itself. Previews is Nothing until
        ''' something assigns it, so callers have to allow for that before they loop over it.
        ''' </summary>
        Public Function GetPreviews() As TypePreviewOut()
            Return Previews
        End Function
    End Class

End Namespace
