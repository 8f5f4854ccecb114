Imports Telbetra.Framework.Exchange

Namespace Gateways.StdGlas
    ''' <summary>
    ''' Glass master data of the application server: glass products, bars, prices and permissions.
    ''' </summary>
    Public Interface IStdGlasGateway
        Function GetDataReload(request As [Global].GetDataReloadRequest) As [Global].GetDataReloadResult
        Function GetProduktData(request As [Global].GetProduktDataRequest) As [Global].GetProduktDataResult
        Function ProduktMapping(request As [Global].ProduktMappingRequest) As [Global].ProduktMappingResult
        Function GetModellZuschlag(request As [Global].GetModellZuschlagRequest) As [Global].GetModellZuschlagResult
        Function GetPermission(request As [Global].GetPermissionRequest) As [Global].GetPermissionResult
        Function GetGlasPreis(request As [Global].GetGlasPreisRequest) As [Global].GetGlasPreisResult
        Function GetSprosseData(request As [Global].GetSprosseDataRequest) As [Global].GetSprosseDataResult
        Function GetSprosseMapping(request As [Global].GetSprosseMappingRequest) As [Global].GetSprosseMappingResult
        Function GetSystemSprosseData(request As [Global].GetSystemSprosseDataRequest) As [Global].GetSystemSprosseDataResult
    End Interface

    ''' <summary>
    ''' Each method posts its request to "StdGlas/" plus the method's own name and maps the reply
    ''' onto the matching result; a Fault reply surfaces from the channel as ExchangeException.
    ''' </summary>
    Friend NotInheritable Class StdGlasGateway
        Implements IStdGlasGateway

        ''' <summary>
        ''' The gateway segment of every URL here, e.g. ".../StdGlas/GetProduktData".
        ''' </summary>
        Private Const s_Name As String = "StdGlas"
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetDataReload(request As [Global].GetDataReloadRequest) As [Global].GetDataReloadResult Implements IStdGlasGateway.GetDataReload
            Return m_Channel.Call(Of [Global].GetDataReloadResult)(s_Name, "GetDataReload", request)
        End Function

        Public Function GetProduktData(request As [Global].GetProduktDataRequest) As [Global].GetProduktDataResult Implements IStdGlasGateway.GetProduktData
            Return m_Channel.Call(Of [Global].GetProduktDataResult)(s_Name, "GetProduktData", request)
        End Function

        Public Function ProduktMapping(request As [Global].ProduktMappingRequest) As [Global].ProduktMappingResult Implements IStdGlasGateway.ProduktMapping
            Return m_Channel.Call(Of [Global].ProduktMappingResult)(s_Name, "ProduktMapping", request)
        End Function

        Public Function GetModellZuschlag(request As [Global].GetModellZuschlagRequest) As [Global].GetModellZuschlagResult Implements IStdGlasGateway.GetModellZuschlag
            Return m_Channel.Call(Of [Global].GetModellZuschlagResult)(s_Name, "GetModellZuschlag", request)
        End Function

        Public Function GetPermission(request As [Global].GetPermissionRequest) As [Global].GetPermissionResult Implements IStdGlasGateway.GetPermission
            Return m_Channel.Call(Of [Global].GetPermissionResult)(s_Name, "GetPermission", request)
        End Function

        Public Function GetGlasPreis(request As [Global].GetGlasPreisRequest) As [Global].GetGlasPreisResult Implements IStdGlasGateway.GetGlasPreis
            Return m_Channel.Call(Of [Global].GetGlasPreisResult)(s_Name, "GetGlasPreis", request)
        End Function

        Public Function GetSprosseData(request As [Global].GetSprosseDataRequest) As [Global].GetSprosseDataResult Implements IStdGlasGateway.GetSprosseData
            Return m_Channel.Call(Of [Global].GetSprosseDataResult)(s_Name, "GetSprosseData", request)
        End Function

        Public Function GetSprosseMapping(request As [Global].GetSprosseMappingRequest) As [Global].GetSprosseMappingResult Implements IStdGlasGateway.GetSprosseMapping
            Return m_Channel.Call(Of [Global].GetSprosseMappingResult)(s_Name, "GetSprosseMapping", request)
        End Function

        Public Function GetSystemSprosseData(request As [Global].GetSystemSprosseDataRequest) As [Global].GetSystemSprosseDataResult Implements IStdGlasGateway.GetSystemSprosseData
            Return m_Channel.Call(Of [Global].GetSystemSprosseDataResult)(s_Name, "GetSystemSprosseData", request)
        End Function

    End Class
End Namespace
Namespace Gateways.StdGlas.[Global]

    ' Errors and permission -----------------------------------------------------

    Public Class GlasErrorItemOut
        ''' <summary>
        ''' Integer?, so a missing or empty Version stays Nothing instead of becoming 0.
        ''' </summary>
        Public Property Version As Integer?
        Public Property ErrorCode As String
        Public Property ErrorText As String
    End Class

    Public Class GlasErrorOut
        Public Property Version As Integer?
        ''' <summary>
        ''' Filled from the Item children of the ErrorItems element, in order.
        ''' </summary>
        Public Property ErrorItems As GlasErrorItemOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no ErrorItems element.
        ''' </summary>
        Public Function GetErrorItems() As GlasErrorItemOut()
            Return ErrorItems
        End Function
    End Class

    Public Class GlasErrorLogEntryOut
        Public Property Version As Integer?
        ''' <summary>
        ''' Integer?, so empty text stays Nothing; the reply element must be named "Type" to land
        ''' here.
        ''' </summary>
        Public Property Type As Integer?
        Public Property Fehler As GlasErrorOut
    End Class

    ''' <summary>
    ''' Only Fehler is read; any Version or Type elements in such an entry are ignored because this
    ''' class has no matching properties.
    ''' </summary>
    Public Class SprosseErrorLogEntryOut
        Public Property Fehler As GlasErrorOut
    End Class

    Public Class GlasErrorItemIn
        ''' <summary>
        ''' Arguments left Nothing are omitted from the request XML.
        ''' </summary>
        Public Sub New(version As Integer?, errorCode As String, errorText As String)
            Me.Version = version
            Me.ErrorCode = errorCode
            Me.ErrorText = errorText
        End Sub
        Public Property Version As Integer?
        Public Property ErrorCode As String
        Public Property ErrorText As String
    End Class

    Public Class GlasErrorIn
        Public Sub New(version As Integer?, items As GlasErrorItemIn())
            Me.Version = version
            ' Sent as an Items element with one Item child per entry.
            Me.Items = items
        End Sub
        Public Property Version As Integer?
        Public Property Items As GlasErrorItemIn()
    End Class

    Public Class GlasErrorLogEntryIn
        ''' <summary>
        ''' One entry nests as Item, then Fehler, then Items, then Item, each level built by
        ''' recursion in ToXml.
        ''' </summary>
        Public Sub New(version As Integer?, type As Integer?, fehler As GlasErrorIn)
            Me.Version = version
            Me.Type = type
            Me.Fehler = fehler
        End Sub
        Public Property Version As Integer?
        Public Property Type As Integer?
        Public Property Fehler As GlasErrorIn
    End Class

    Public Class GetPermissionRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' One entry with one error item goes out as Request/Entries/Item/Fehler/Items/Item,
        ''' carrying whichever of Version, ErrorCode and ErrorText are not Nothing.
        ''' </summary>
        Public Sub New(entries As GlasErrorLogEntryIn())
            Me.Entries = entries
        End Sub
        Public Property Entries As GlasErrorLogEntryIn()
    End Class

    Public Class GetPermissionResult
        ''' <summary>
        ''' Nullable, so a reply without CallReturn leaves it Nothing rather than False.
        ''' </summary>
        Public Property CallReturn As Boolean?
        Public Property PermittedBy As String
        ''' <summary>
        ''' Kept as the server's text and not parsed.
        ''' </summary>
        Public Property PermittedAt As String
    End Class

    ' Reload ----------------------------------------------------------------------

    Public Class GetDataReloadRequest
        Inherits GatewayRequest
    End Class

    Public Class GetDataReloadResult
        ''' <summary>
        ''' Not nullable, so a missing DataReload reads as False.
        ''' </summary>
        Public Property DataReload As Boolean
        ''' <summary>
        ''' Kept as text exactly as received.
        ''' </summary>
        Public Property Timestamp As String
    End Class

    ' Products --------------------------------------------------------------------

    ''' <summary>
    ''' A glass product of a supplier, as the server knows it.
    ''' </summary>
    Public Class GlasProduktOut
        ''' <summary>
        ''' Filled by matching child elements named Lieferant, Produkt and Bezeichnung; other
        ''' children are ignored.
        ''' </summary>
        Public Property Lieferant As String
        Public Property Produkt As String
        Public Property Bezeichnung As String
    End Class

    ''' <summary>
    ''' No constructor arguments: set the properties before the call, since only those that are not
    ''' Nothing are sent.
    ''' </summary>
    Public Class GetProduktDataRequest
        Inherits GatewayRequest
        Public Property Lieferant As String
        Public Property Produkt As String
        ''' <summary>
        ''' Left unset, these flags are omitted entirely, so the server can tell an unset flag from
        ''' False.
        ''' </summary>
        Public Property ScheibenAufbauChanged As Boolean?
        Public Property TechWerteOutOfDate As Boolean?
        Public Property RandVerbundChanged As Boolean?
    End Class

    ''' <summary>
    ''' The part of a product request that the CAD side keeps as change data.
    ''' </summary>
    Public Class GetProduktDataRequestK3Tec
        Inherits ExchangeData

        ''' <summary>
        ''' Copies only the five product fields; the request's ParentWindowHandle is not taken over.
        ''' </summary>
        Public Sub New(request As GetProduktDataRequest)
            MyBase.New(1, "GetProduktDataRequestK3Tec")
            Lieferant = request.Lieferant
            Produkt = request.Produkt
            ScheibenAufbauChanged = request.ScheibenAufbauChanged
            TechWerteOutOfDate = request.TechWerteOutOfDate
            RandVerbundChanged = request.RandVerbundChanged
        End Sub

        ''' <summary>
        ''' Each property is tagged through ExchangeData with a lower-case name that differs from
        ''' the property name.
        ''' </summary>
        <ExchangeData("lieferant")>
        Public Property Lieferant As String
        <ExchangeData("produkt")>
        Public Property Produkt As String
        <ExchangeData("scheiben_aufbau_changed")>
        Public Property ScheibenAufbauChanged As Boolean?
        <ExchangeData("tech_werte_out_of_date")>
        Public Property TechWerteOutOfDate As Boolean?
        <ExchangeData("rand_verbund_changed")>
        Public Property RandVerbundChanged As Boolean?
    End Class

    Public Class GetProduktDataResult
        ''' <summary>
        ''' All flags are nullable, so a missing or empty reply element leaves the flag Nothing.
        ''' </summary>
        Public Property GlasValid As Boolean?
        Public Property NeedsPermission As Boolean?
        Public Property IstFolgeProdukt As Boolean?
        Public Property GlasWithError As Boolean?
        Public Property Produkt As GlasProduktOut
        Public Property Fehler As GlasErrorLogEntryOut()

        ''' <summary>
        ''' Returns Nothing when the reply carried no Fehler element.
        ''' </summary>
        Public Function GetFehler() As GlasErrorLogEntryOut()
            Return Fehler
        End Function
    End Class

    ''' <summary>
    ''' Carries the same two keys as GetProduktDataRequest but no change flags.
    ''' </summary>
    Public Class ProduktMappingRequest
        Inherits GatewayRequest
        Public Property Lieferant As String
        Public Property Produkt As String
    End Class

    Public Class ProduktMappingResult
        Public Property NeedsPermission As Boolean?
        Public Property GlasWithError As Boolean?
        ''' <summary>
        ''' An empty Produkt element still yields a GlasProduktOut whose fields are all Nothing.
        ''' </summary>
        Public Property Produkt As GlasProduktOut
        Public Property Fehler As GlasErrorLogEntryOut()

        Public Function GetFehler() As GlasErrorLogEntryOut()
            Return Fehler
        End Function
    End Class

    Public Class GetModellZuschlagRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Either argument left Nothing is omitted from the request.
        ''' </summary>
        Public Sub New(modell As String, lieferant As String)
            Me.Modell = modell
            Me.Lieferant = lieferant
        End Sub
        Public Property Modell As String
        Public Property Lieferant As String
    End Class

    ''' <summary>
    ''' Without properties, the reply content is dropped once the Fault check has passed.
    ''' </summary>
    Public Class GetModellZuschlagResult
    End Class

    ' Prices ----------------------------------------------------------------------

    Public Class GetGlasPreisRequest
        Inherits GatewayRequest
        Public Property Lieferant As String
        Public Property Produkt As String
    End Class

    Public Class GlasPreisAuswertungOut
        ''' <summary>
        ''' Integer?, so an empty LieferZeit stays Nothing.
        ''' </summary>
        Public Property LieferZeit As Integer?
    End Class

    ''' <summary>
    ''' Without properties, each Zeiten entry becomes an empty object, but the array length still
    ''' follows the reply: three Item children give three instances.
    ''' </summary>
    Public Class GlasPreisZeitOut
    End Class

    Public Class GlasPreisArtikelOut
    End Class

    Public Class GetGlasPreisResult
        Public Property Auswertung As GlasPreisAuswertungOut
        Public Property Zeiten As GlasPreisZeitOut()
        Public Property Artikel As GlasPreisArtikelOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no Zeiten element.
        ''' </summary>
        Public Function GetZeiten() As GlasPreisZeitOut()
            Return Zeiten
        End Function

        ''' <summary>
        ''' Returns Nothing when the reply had no Artikel element.
        ''' </summary>
        Public Function GetArtikel() As GlasPreisArtikelOut()
            Return Artikel
        End Function
    End Class

    ' Glazing bars ----------------------------------------------------------------

    Public Class GlasSprosseFarbeIn
        ''' <summary>
        ''' The RGB parts are plain Integers and always sent, 0 included; a Nothing RAL text is left
        ''' out, so (0, 128, 255, Nothing) sends three colour elements and no FarbeRal.
        ''' </summary>
        Public Sub New(rot As Integer, gruen As Integer, blau As Integer, ral As String)
            FarbeRgbRot = rot
            FarbeRgbGruen = gruen
            FarbeRgbBlau = blau
            FarbeRal = ral
        End Sub
        Public Property FarbeRgbRot As Integer
        Public Property FarbeRgbGruen As Integer
        Public Property FarbeRgbBlau As Integer
        Public Property FarbeRal As String
    End Class

    Public Class GlasSprosseFarbeOut
        ''' <summary>
        ''' Nullable on the reply side, so missing parts stay Nothing instead of reading as 0.
        ''' </summary>
        Public Property FarbeRgbRot As Integer?
        Public Property FarbeRgbGruen As Integer?
        Public Property FarbeRgbBlau As Integer?
        Public Property FarbeRal As String
    End Class

    Public Class GetSprosseDataRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' The Single thicknesses and the two Boolean flags always appear in the request; string
        ''' arguments and farben are omitted when Nothing.
        ''' </summary>
        Public Sub New(languageKey As String, sprache As String, systemSprosseKey As String,
                       systemFarbeKey As String, systemFarbeAussenKey As String, systemFarbeInnenKey As String,
                       systemLageKey As String, lieferant As String, bemerkung As String,
                       dickeSzr1 As Single, dickeSzr2 As Single, dickeSzr3 As Single,
                       systemFarbeChanged As Boolean, abstandhalter As String, abstandhalterFarbe As String, abstandhalterFarbeSystem As String,
                       sprosseFarbeChanged As Boolean, farbeBez As String, farben As GlasSprosseFarbeIn())
            Me.LanguageKey = languageKey
            Me.Sprache = sprache
            Me.SystemSprosseKey = systemSprosseKey
            Me.SystemFarbeKey = systemFarbeKey
            Me.SystemFarbeAussenKey = systemFarbeAussenKey
            Me.SystemFarbeInnenKey = systemFarbeInnenKey
            Me.SystemLageKey = systemLageKey
            Me.Lieferant = lieferant
            Me.Bemerkung = bemerkung
            ' Written with the invariant culture, so 4.5 goes out as "4.5" even where the local
            ' culture would write "4,5".
            Me.DickeSzr1 = dickeSzr1
            Me.DickeSzr2 = dickeSzr2
            Me.DickeSzr3 = dickeSzr3
            Me.SystemFarbeChanged = systemFarbeChanged
            Me.Abstandhalter = abstandhalter
            Me.AbstandhalterFarbe = abstandhalterFarbe
            Me.AbstandhalterFarbeSystem = abstandhalterFarbeSystem
            Me.SprosseFarbeChanged = sprosseFarbeChanged
            Me.FarbeBez = farbeBez
            ' Each colour becomes one Item under Farben, in array order.
            Me.Farben = farben
        End Sub
        Public Property LanguageKey As String
        Public Property Sprache As String
        Public Property SystemSprosseKey As String
        Public Property SystemFarbeKey As String
        Public Property SystemFarbeAussenKey As String
        Public Property SystemFarbeInnenKey As String
        Public Property SystemLageKey As String
        Public Property Lieferant As String
        Public Property Bemerkung As String
        Public Property DickeSzr1 As Single
        Public Property DickeSzr2 As Single
        Public Property DickeSzr3 As Single
        Public Property SystemFarbeChanged As Boolean
        Public Property Abstandhalter As String
        Public Property AbstandhalterFarbe As String
        Public Property AbstandhalterFarbeSystem As String
        Public Property SprosseFarbeChanged As Boolean
        Public Property FarbeBez As String
        Public Property Farben As GlasSprosseFarbeIn()
    End Class

    ''' <summary>
    ''' Width and keys of a system glazing bar.
    ''' </summary>
    Public Class SystemSprosseOut
        ''' <summary>
        ''' Read as plain text, so an empty element gives "" rather than Nothing.
        ''' </summary>
        Public Property SystemSprosseKey As String
        Public Property SystemSprosseFarbeKey As String
        ''' <summary>
        ''' Double?, so an empty width stays Nothing, and "12.5" reads as 12.5 under any culture.
        ''' </summary>
        Public Property SystemSprosseBreite As Double?
    End Class

    ''' <summary>
    ''' FromXml's property lookup includes inherited properties, so a SystemSprosseKey element in
    ''' the reply fills the base property.
    ''' </summary>
    Public Class GlasSprosseOut
        Inherits SystemSprosseOut
        Public Property SystemSprosseLageKey As String
        Public Property SprosseKey As String
        Public Property SprosseBez As String
        Public Property SprosseText As String
        Public Property SprosseText2 As String
        Public Property SprosseFarbeKey As String
        Public Property SprosseFarbeAussenKey As String
        Public Property SprosseFarbeInnenKey As String
        Public Property SprosseFarbeBez As String
        Public Property SprosseFarbeText As String
        Public Property SprosseFarbeText2 As String
        Public Property SprosseFarbePreisGrp As String
        Public Property SprFarbeBez As String
        Public Property SprosseLageBez As String
        Public Property SprosseLageText As String
        Public Property SprosseLageText2 As String
        Public Property SprosseBestellkode1 As String
        Public Property SprosseBestellkode2 As String
        Public Property SprosseBestellkode3 As String
        ''' <summary>
        ''' Read as Double?, while GetSprosseDataRequest sends the thicknesses as Single.
        ''' </summary>
        Public Property SprosseDickeSzr1 As Double?
        Public Property SprosseDickeSzr2 As Double?
        Public Property SprosseDickeSzr3 As Double?
        ''' <summary>
        ''' Integer?, so an empty flag stays Nothing.
        ''' </summary>
        Public Property SprosseResultFlag As Integer?
        Public Property SprossenFarbeChanged As Boolean?
        Public Property Farben As GlasSprosseFarbeOut()

        ''' <summary>
        ''' Returns Nothing when the reply carried no Farben element.
        ''' </summary>
        Public Function GetFarben() As GlasSprosseFarbeOut()
            Return Farben
        End Function
    End Class

    ''' <summary>
    ''' What every glazing bar answer carries: the error flag and the error log.
    ''' </summary>
    Public MustInherit Class SprosseResultBase
        ''' <summary>
        ''' The three bar results inherit these two properties, and FromXml fills them from
        ''' top-level reply elements of the same names, just like their own properties.
        ''' </summary>
        Public Property GlasWithError As Boolean?
        Public Property Fehler As SprosseErrorLogEntryOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no Fehler element.
        ''' </summary>
        Public Function GetFehler() As SprosseErrorLogEntryOut()
            Return Fehler
        End Function
    End Class

    Public Class GetSprosseDataResult
        Inherits SprosseResultBase
        ''' <summary>
        ''' Filled from a Sprosse element; without one it stays Nothing.
        ''' </summary>
        Public Property Sprosse As GlasSprosseOut
    End Class

    Public Class GetSprosseMappingRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' Short values are written as plain decimals, so 12 goes out as "12".
        ''' </summary>
        Public Sub New(sprosseNr As Short, farbeNr As Short)
            Me.SprosseNr = sprosseNr
            Me.FarbeNr = farbeNr
        End Sub
        Public Property SprosseNr As Short
        Public Property FarbeNr As Short
    End Class

    Public Class GetSprosseMappingResult
        Inherits SprosseResultBase
        ''' <summary>
        ''' Nullable, so a missing SprosseValid stays Nothing rather than False.
        ''' </summary>
        Public Property SprosseValid As Boolean?
        ''' <summary>
        ''' Typed as SystemSprosseOut, so only the system keys and the width are read from the
        ''' SprosseMapping element.
        ''' </summary>
        Public Property SprosseMapping As SystemSprosseOut
    End Class

    Public Class GetSystemSprosseDataRequest
        Inherits GatewayRequest
        Public Sub New(systemSprosseKey As String)
            ' A Nothing key is omitted, leaving only ParentWindowHandle in the request.
            Me.SystemSprosseKey = systemSprosseKey
        End Sub
        Public Property SystemSprosseKey As String
    End Class

    Public Class GetSystemSprosseDataResult
        Inherits SprosseResultBase
        Public Property SprosseValid As Boolean?
        ''' <summary>
        ''' Filled from a SystemSprosse element; without one it stays Nothing.
        ''' </summary>
        Public Property SystemSprosse As SystemSprosseOut
    End Class

End Namespace
