' Declares the client-side contract for a remote SOAP service. It consists of one service
' interface and four integer-backed enums that are marked as data contracts, so they can travel
' inside messages. A proxy or channel factory built on IService turns each method call into a
' request message tagged with that operation's Action string, then waits for a reply tagged with
' its ReplyAction. Every operation except Login takes a string parameter named token or usertoken.
' Action strings, parameter names, parameter order and enum member names all form the wire format,
' so they must stay aligned with what the server expects.
Imports Telbetra.Construction
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Global.Norvivex

    ''' <summary>
    ''' Client endpoint configuration refers to the contract by the ConfigurationName string, not by
    ''' the VB type name. Renaming the interface therefore leaves configuration lookups intact, but
    ''' changing this string requires the same change wherever endpoints name the contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Norvivex.IService")>  _
    Public Interface IService

        ''' <summary>
        ''' The server dispatches each request by its Action and the client matches the reply by its
        ''' ReplyAction, so a method can be renamed in VB only if both strings stay as they are.
        ''' Parameter names become message element names and are serialized in declared order, so
        ''' renaming or reordering arguments changes the message even when callers still compile.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTuerenKatalog", ReplyAction:="http://tempuri.org/IService/GetTuerenKatalogResponse")>  _
        Function GetTuerenKatalog(ByVal programmid As Integer, ByVal token As String) As tuerkatalogitem()

        ''' <summary>
        ''' Has exactly the same signature as GetTuerenKatalog and differs only in its action
        ''' strings, so which server operation runs depends solely on which method is called.
        ''' GetFarbenWeb, GetDekoreWeb, GetOrnamentglaeserWeb and GetZubehoerWeb follow the same
        ''' pattern.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTuerenKatalogWeb", ReplyAction:="http://tempuri.org/IService/GetTuerenKatalogWebResponse")>  _
        Function GetTuerenKatalogWeb(ByVal programmid As Integer, ByVal token As String) As tuerkatalogitem()

        ''' <summary>
        ''' Takes only the token and returns an array of model, whereas GetTuer below selects a
        ''' single model by an integer id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTueren", ReplyAction:="http://tempuri.org/IService/GetTuerenResponse")>  _
        Function GetTueren(ByVal token As String) As model()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTuer", ReplyAction:="http://tempuri.org/IService/GetTuerResponse")>  _
        Function GetTuer(ByVal id As Integer, ByVal token As String) As model

        ''' <summary>
        ''' GetFarben and GetDekore take a group id (farbgrid, dekorgrid) and return arrays, while
        ''' GetFarbe and GetDekor further down take a single item id. Both kinds of id are plain
        ''' Integer, so the types do not stop a group id from being passed where an item id belongs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetFarben", ReplyAction:="http://tempuri.org/IService/GetFarbenResponse")>  _
        Function GetFarben(ByVal farbgrid As Integer, ByVal token As String) As farbe()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetFarbenWeb", ReplyAction:="http://tempuri.org/IService/GetFarbenWebResponse")>  _
        Function GetFarbenWeb(ByVal farbgrid As Integer, ByVal token As String) As farbe()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetDekore", ReplyAction:="http://tempuri.org/IService/GetDekoreResponse")>  _
        Function GetDekore(ByVal dekorgrid As Integer, ByVal token As String) As dekor()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetDekoreWeb", ReplyAction:="http://tempuri.org/IService/GetDekoreWebResponse")>  _
        Function GetDekoreWeb(ByVal dekorgrid As Integer, ByVal token As String) As dekor()

        ''' <summary>
        ''' Unlike the colour, dekor and glass lookups around it, GetDesignstrukturen has no Web
        ''' counterpart in this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetDesignstrukturen", ReplyAction:="http://tempuri.org/IService/GetDesignstrukturenResponse")>  _
        Function GetDesignstrukturen(ByVal designstrukturgrid As Integer, ByVal token As String) As designstruktur()

        ''' <summary>
        ''' Its parameter is spelled modelid, while most model-keyed operations use modellid.
        ''' Because parameter names are element names on the wire, the spellings must not be unified
        ''' in this declaration alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetOrnamentrahmen", ReplyAction:="http://tempuri.org/IService/GetOrnamentrahmenResponse")>  _
        Function GetOrnamentrahmen(ByVal modelid As Integer, ByVal token As String) As ornamentrahmen()

        ''' <summary>
        ''' Keyed by a glass group id, unlike GetSchmuckglaeser below, which is keyed by a model id
        ''' even though both return glas arrays.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetOrnamentglaeser", ReplyAction:="http://tempuri.org/IService/GetOrnamentglaeserResponse")>  _
        Function GetOrnamentglaeser(ByVal glasgrpid As Integer, ByVal token As String) As glas()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetOrnamentglaeserWeb", ReplyAction:="http://tempuri.org/IService/GetOrnamentglaeserWebResponse")>  _
        Function GetOrnamentglaeserWeb(ByVal glasgrpid As Integer, ByVal token As String) As glas()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetSchmuckglaeser", ReplyAction:="http://tempuri.org/IService/GetSchmuckglaeserResponse")>  _
        Function GetSchmuckglaeser(ByVal modellid As Integer, ByVal token As String) As glas()

        ''' <summary>
        ''' GetVarianten, GetSockelbleche and GetIndoorDesign all return the same variante element
        ''' type, so results from the three can be handled by one routine.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetVarianten", ReplyAction:="http://tempuri.org/IService/GetVariantenResponse")>  _
        Function GetVarianten(ByVal modellid As Integer, ByVal token As String) As variante()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTuerProgramme", ReplyAction:="http://tempuri.org/IService/GetTuerProgrammeResponse")>  _
        Function GetTuerProgramme(ByVal token As String) As tuerprogramm()

        ''' <summary>
        ''' Puts token before modellid, as GetZubehoer, GetMatchedSeitenteile and
        ''' GetAufsatzVarianten also do. This is the reverse of GetVarianten and most other
        ''' model-keyed operations, and the message carries elements in this declared order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetModelltypen", ReplyAction:="http://tempuri.org/IService/GetModelltypenResponse")>  _
        Function GetModelltypen(ByVal token As String, ByVal modellid As Integer) As modelltyp()

        ''' <summary>
        ''' Returns a single dekor by id, in contrast to GetDekore's group lookup. GetFarbe and
        ''' GetRahmen below follow the same single-item shape of id then token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetDekor", ReplyAction:="http://tempuri.org/IService/GetDekorResponse")>  _
        Function GetDekor(ByVal id As Integer, ByVal token As String) As dekor

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetFarbe", ReplyAction:="http://tempuri.org/IService/GetFarbeResponse")>  _
        Function GetFarbe(ByVal id As Integer, ByVal token As String) As farbe

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenFarbenFolien", ReplyAction:="http://tempuri.org/IService/GetKundenFarbenFolienResponse")>  _
        Function GetKundenFarbenFolien(ByVal token As String) As kunden_farben_folien()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetRahmen", ReplyAction:="http://tempuri.org/IService/GetRahmenResponse")>  _
        Function GetRahmen(ByVal id As Integer, ByVal token As String) As ornamentrahmen

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetStandardkonstruktion", ReplyAction:="http://tempuri.org/IService/GetStandardkonstruktionResponse")>  _
        Function GetStandardkonstruktion(ByVal modellid As Integer, ByVal token As String) As Norvivex.Standardkonfiguration

        ''' <summary>
        ''' DeleteFileFromMongoDB identifies the file by a string FileID, and SaveFileToMongoDB
        ''' sends only a Filename string. No file bytes travel in either request, unlike
        ''' SaveFileToServer, which carries a byte array.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/DeleteFileFromMongoDB", ReplyAction:="http://tempuri.org/IService/DeleteFileFromMongoDBResponse")>  _
        Function DeleteFileFromMongoDB(ByVal token As String, ByVal FileID As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveFileToMongoDB", ReplyAction:="http://tempuri.org/IService/SaveFileToMongoDBResponse")>  _
        Function SaveFileToMongoDB(ByVal token As String, ByVal Filename As String) As String

        ''' <summary>
        ''' All five parameters are String, including FileSize and Guid, so the caller formats those
        ''' values as text. Since the compiler cannot catch two swapped arguments here, passing them
        ''' by name is the way to keep them in place.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveFileDataToSQL", ReplyAction:="http://tempuri.org/IService/SaveFileDataToSQLResponse")>  _
        Function SaveFileDataToSQL(ByVal token As String, ByVal FileName As String, ByVal FileSize As String, ByVal Guid As String, ByVal Desc As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetUserImages", ReplyAction:="http://tempuri.org/IService/GetUserImagesResponse")>  _
        Function GetUserImages(ByVal token As String) As kundenbild()

        ''' <summary>
        ''' User images are listed by token alone through GetUserImages, and DeleteUserImage removes
        ''' one by its integer BID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/DeleteUserImage", ReplyAction:="http://tempuri.org/IService/DeleteUserImageResponse")>  _
        Function DeleteUserImage(ByVal token As String, ByVal BID As Integer) As Boolean

        ''' <summary>
        ''' The only glass lookup that takes both a group id and a model id, in that order, ahead of
        ''' the token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetTechnischeGlaeser", ReplyAction:="http://tempuri.org/IService/GetTechnischeGlaeserResponse")>  _
        Function GetTechnischeGlaeser(ByVal tglasgrpid As Integer, ByVal modellid As Integer, ByVal token As String) As technischeglaeser()

        ''' <summary>
        ''' Five adjacent Integer arguments can be transposed without a compile error. The fakor and
        ''' rabatt arguments are Double, unlike the Decimal measurements in the Update operations. A
        ''' rabatt of 0.1 is therefore sent as the nearest binary double, not exactly one tenth.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetMehrpreise", ReplyAction:="http://tempuri.org/IService/GetMehrpreiseResponse")>  _
        Function GetMehrpreise(ByVal modellid As Integer, ByVal modellgruppe As Integer, ByVal preisliste As Integer, ByVal typ As Integer, ByVal material As Integer, ByVal token As String, ByVal fakor As Double, ByVal rabatt As Double) As mehrpreisitem()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetSockelbleche", ReplyAction:="http://tempuri.org/IService/GetSockelblecheResponse")>  _
        Function GetSockelbleche(ByVal modellid As Integer, ByVal token As String) As variante()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetIndoorDesign", ReplyAction:="http://tempuri.org/IService/GetIndoorDesignResponse")>  _
        Function GetIndoorDesign(ByVal modellid As Integer, ByVal token As String) As variante()

        ''' <summary>
        ''' Like GetPaneele, GetSonderglaeser and GetGlasaufbau further down, it takes modellid then
        ''' token and returns its own element type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetSprossen", ReplyAction:="http://tempuri.org/IService/GetSprossenResponse")>  _
        Function GetSprossen(ByVal modellid As Integer, ByVal token As String) As sprosse()

        ''' <summary>
        ''' Takes only the token and returns a new Modellkonfiguration in the reply.
        ''' NewPreisobjeckt, NewProfilobjeckt and GetEmptyKonditionen have the same shape and hand
        ''' back a fresh object from the server.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/NewKonfiguration", ReplyAction:="http://tempuri.org/IService/NewKonfigurationResponse")>  _
        Function NewKonfiguration(ByVal token As String) As Norvivex.Modellkonfiguration

        ''' <summary>
        ''' The Konfiguration operations share a transkey string. GetKonfigurationen returns an
        ''' array of benutzerstore for it, GetKonfigurationenPosition narrows the result to one
        ''' entry by a position string, and DeleteKonfigurationen takes transkey alone. These three
        ''' put transkey before token, while the Copy operations put token first. Since all of these
        ''' are strings, a swapped pair compiles silently.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKonfigurationen", ReplyAction:="http://tempuri.org/IService/GetKonfigurationenResponse")>  _
        Function GetKonfigurationen(ByVal transkey As String, ByVal token As String) As benutzerstore()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKonfigurationenPosition", ReplyAction:="http://tempuri.org/IService/GetKonfigurationenPositionResponse")>  _
        Function GetKonfigurationenPosition(ByVal transkey As String, ByVal token As String, ByVal position As String) As benutzerstore

        ''' <summary>
        ''' The source entry is named by transkey and positions_id, and the destination by
        ''' new_transkey and new_position_id. With every parameter typed String, only named
        ''' arguments guard against mixing up source and destination.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/CopyKonfigurationPosition", ReplyAction:="http://tempuri.org/IService/CopyKonfigurationPositionResponse")>  _
        Function CopyKonfigurationPosition(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String) As Boolean

        ''' <summary>
        ''' Matches CopyKonfigurationPosition but adds a trailing kdtoken, a second token string
        ''' that is separate from the leading token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/CopyHaendlerKonfigurationsPosition", ReplyAction:="http://tempuri.org/IService/CopyHaendlerKonfigurationsPositionResponse")>  _
        Function CopyHaendlerKonfigurationsPosition(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String, ByVal kdtoken As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/DeleteKonfigurationen", ReplyAction:="http://tempuri.org/IService/DeleteKonfigurationenResponse")>  _
        Function DeleteKonfigurationen(ByVal transkey As String, ByVal token As String) As Boolean

        ''' <summary>
        ''' Sends a whole benutzerstore, the same type that GetKonfigurationenPosition returns, so a
        ''' fetched entry can be edited and sent back through this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveKonfigurationen", ReplyAction:="http://tempuri.org/IService/SaveKonfigurationenResponse")>  _
        Function SaveKonfigurationen(ByVal store As Norvivex.benutzerstore, ByVal token As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetPaneele", ReplyAction:="http://tempuri.org/IService/GetPaneeleResponse")>  _
        Function GetPaneele(ByVal modellid As Integer, ByVal token As String) As paneel()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetSonderglaeser", ReplyAction:="http://tempuri.org/IService/GetSonderglaeserResponse")>  _
        Function GetSonderglaeser(ByVal modellid As Integer, ByVal token As String) As sonderglas()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetGlasaufbau", ReplyAction:="http://tempuri.org/IService/GetGlasaufbauResponse")>  _
        Function GetGlasaufbau(ByVal modellid As Integer, ByVal token As String) As glasaufbau()

        ''' <summary>
        ''' The only operation with neither a token nor a usertoken parameter. Email and password
        ''' travel as ordinary string elements in the message body, and the call returns a string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/Login", ReplyAction:="http://tempuri.org/IService/LoginResponse")>  _
        Function Login(ByVal email As String, ByVal password As String) As String

        ''' <summary>
        ''' Returns the same tuerkatalogitem element type as GetTuerenKatalog,
        ''' GetMatchedSeitenteile, GetAktionsModelle and GetKundenKatalogTueren.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SearchTueren", ReplyAction:="http://tempuri.org/IService/SearchTuerenResponse")>  _
        Function SearchTueren(ByVal token As String, ByVal query As String) As tuerkatalogitem()

        ''' <summary>
        ''' Text XML encodings carry a Byte() argument as base64, which grows it by about a third.
        ''' For example, 3,000,000 image bytes become 4,000,000 characters, and the whole message
        ''' must fit within the binding's size quotas.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveFileToServer", ReplyAction:="http://tempuri.org/IService/SaveFileToServerResponse")>  _
        Function SaveFileToServer(ByVal token As String, ByVal GuidKey As String, ByVal ImageData() As Byte) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SendMail", ReplyAction:="http://tempuri.org/IService/SendMailResponse")>  _
        Function SendMail(ByVal token As String, ByVal MailRec As String) As Boolean

        ''' <summary>
        ''' GetKundenelemente filters by a type string. SaveKundenelement and DeleteKundenelement
        ''' below take a whole kundenelemente object rather than an id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenelemente", ReplyAction:="http://tempuri.org/IService/GetKundenelementeResponse")>  _
        Function GetKundenelemente(ByVal token As String, ByVal type As String) As kundenelemente()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveKundenelement", ReplyAction:="http://tempuri.org/IService/SaveKundenelementResponse")>  _
        Function SaveKundenelement(ByVal token As String, ByVal element As kundenelemente) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/DeleteKundenelement", ReplyAction:="http://tempuri.org/IService/DeleteKundenelementResponse")>  _
        Function DeleteKundenelement(ByVal token As String, ByVal element As kundenelemente) As Boolean

        ''' <summary>
        ''' GetPulver and GetFolien share their return type with GetKundenelemente. Both take an
        ''' as400id string where GetKundenelemente takes type, and they differ from each other only
        ''' in their action strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetPulver", ReplyAction:="http://tempuri.org/IService/GetPulverResponse")>  _
        Function GetPulver(ByVal token As String, ByVal as400id As String) As kundenelemente()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetFolien", ReplyAction:="http://tempuri.org/IService/GetFolienResponse")>  _
        Function GetFolien(ByVal token As String, ByVal as400id As String) As kundenelemente()

        ''' <summary>
        ''' SetSessionLog, WriteErrorLog and GetUserRestrictions name their first parameter
        ''' usertoken. Because the parameter name is the element name, renaming it to token to match
        ''' the rest would change what the server receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SetSessionLog", ReplyAction:="http://tempuri.org/IService/SetSessionLogResponse")>  _
        Function SetSessionLog(ByVal usertoken As String, ByVal username As String, ByVal utxt As String) As Boolean

        ''' <summary>
        ''' Takes two token strings and returns a plain string rather than a Boolean or a
        ''' StatusMessage.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SessionStatus", ReplyAction:="http://tempuri.org/IService/SessionStatusResponse")>  _
        Function SessionStatus(ByVal token As String, ByVal session_token As String) As String

        ''' <summary>
        ''' All five parameters are strings, so a stack trace passed in the url slot would compile.
        ''' Named arguments keep them apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/WriteErrorLog", ReplyAction:="http://tempuri.org/IService/WriteErrorLogResponse")>  _
        Function WriteErrorLog(ByVal usertoken As String, ByVal session_token As String, ByVal url As String, ByVal stacktrace As String, ByVal function_name As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetUserRestrictions", ReplyAction:="http://tempuri.org/IService/GetUserRestrictionsResponse")>  _
        Function GetUserRestrictions(ByVal usertoken As String) As userrestrictions

        ''' <summary>
        ''' GetZubehoer and GetZubehoerWeb have the same signature of token then modellid, and they
        ''' are told apart only by their action strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetZubehoer", ReplyAction:="http://tempuri.org/IService/GetZubehoerResponse")>  _
        Function GetZubehoer(ByVal token As String, ByVal modellid As Integer) As zubehoer()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetZubehoerWeb", ReplyAction:="http://tempuri.org/IService/GetZubehoerWebResponse")>  _
        Function GetZubehoerWeb(ByVal token As String, ByVal modellid As Integer) As zubehoer()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetMatchedSeitenteile", ReplyAction:="http://tempuri.org/IService/GetMatchedSeitenteileResponse")>  _
        Function GetMatchedSeitenteile(ByVal token As String, ByVal modellid As Integer) As tuerkatalogitem()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetAufsatzVarianten", ReplyAction:="http://tempuri.org/IService/GetAufsatzVariantenResponse")>  _
        Function GetAufsatzVarianten(ByVal token As String, ByVal modellid As Integer) As aufsatzvariante()

        ''' <summary>
        ''' Takes no filter beyond the token, while GetKundenpreiseByType below adds a type string
        ''' and returns the same kundenpreis element type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenpreise", ReplyAction:="http://tempuri.org/IService/GetKundenpreiseResponse")>  _
        Function GetKundenpreise(ByVal token As String) As kundenpreis()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/NewPreisobjeckt", ReplyAction:="http://tempuri.org/IService/NewPreisobjecktResponse")>  _
        Function NewPreisobjeckt(ByVal token As String) As Norvivex.Preisobjekt

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/NewProfilobjeckt", ReplyAction:="http://tempuri.org/IService/NewProfilobjecktResponse")>  _
        Function NewProfilobjeckt(ByVal token As String) As Norvivex.Profilobjekt

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenpreiseByType", ReplyAction:="http://tempuri.org/IService/GetKundenpreiseByTypeResponse")>  _
        Function GetKundenpreiseByType(ByVal token As String, ByVal type As String) As kundenpreis()

        ''' <summary>
        ''' Combines an integer modellid with a type string, in the order token, modellid, type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetModellDokumente", ReplyAction:="http://tempuri.org/IService/GetModellDokumenteResponse")>  _
        Function GetModellDokumente(ByVal token As String, ByVal modellid As Integer, ByVal type As String) As dokumente()

        ''' <summary>
        ''' The brackets around to escape the VB keyword To. The parameter is still named to, so it
        ''' is serialized under that name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SendAnfrage", ReplyAction:="http://tempuri.org/IService/SendAnfrageResponse")>  _
        Function SendAnfrage(ByVal token As String, ByVal [to] As String, ByVal cc As String, ByVal text As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetHaendler", ReplyAction:="http://tempuri.org/IService/GetHaendlerResponse")>  _
        Function GetHaendler(ByVal token As String) As haendler

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetEmptyKonditionen", ReplyAction:="http://tempuri.org/IService/GetEmptyKonditionenResponse")>  _
        Function GetEmptyKonditionen(ByVal token As String) As Norvivex.Konditionenobjekt

        ''' <summary>
        ''' Returns only a Boolean, so a caller can check it before requesting the list from
        ''' GetAktionsModelle. Both calls take just the token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/HasAktionsModelle", ReplyAction:="http://tempuri.org/IService/HasAktionsModelleResponse")>  _
        Function HasAktionsModelle(ByVal token As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetAktionsModelle", ReplyAction:="http://tempuri.org/IService/GetAktionsModelleResponse")>  _
        Function GetAktionsModelle(ByVal token As String) As tuerkatalogitem()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetProfilhersteller", ReplyAction:="http://tempuri.org/IService/GetProfilherstellerResponse")>  _
        Function GetProfilhersteller(ByVal token As String) As profilhersteller()

        ''' <summary>
        ''' GetKundenKataloge lists kunden_katalog entries, and GetKundenKatalogTueren then takes
        ''' one of their integer katalog_id values to list catalog items.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenKataloge", ReplyAction:="http://tempuri.org/IService/GetKundenKatalogeResponse")>  _
        Function GetKundenKataloge(ByVal token As String) As kunden_katalog()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetKundenKatalogTueren", ReplyAction:="http://tempuri.org/IService/GetKundenKatalogTuerenResponse")>  _
        Function GetKundenKatalogTueren(ByVal token As String, ByVal katalog_id As Integer) As tuerkatalogitem()

        ''' <summary>
        ''' Each Update operation addresses one stored configuration entry by token, transkey and
        ''' pos, and returns a StatusMessage instead of a Boolean. Callers read the outcome from
        ''' that object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateDin", ReplyAction:="http://tempuri.org/IService/UpdateDinResponse")>  _
        Function UpdateDin(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal din As String) As Norvivex.StatusMessage

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateOeffnungsart", ReplyAction:="http://tempuri.org/IService/UpdateOeffnungsartResponse")>  _
        Function UpdateOeffnungsart(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal art As String) As Norvivex.StatusMessage

        ''' <summary>
        ''' After pos come twenty Integer arguments, in five groups of four that share the suffixes
        ''' xa, ya, xb and yb under the prefixes si, so, vi, vo and b. All twenty share one type, so
        ''' swapping soxa with soya, for example, compiles and silently sends the wrong values. Pass
        ''' them by name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateRaster", ReplyAction:="http://tempuri.org/IService/UpdateRasterResponse")>  _
        Function UpdateRaster(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal sixa As Integer, ByVal siya As Integer, ByVal sixb As Integer, ByVal siyb As Integer, ByVal soxa As Integer, ByVal soya As Integer, ByVal soxb As Integer, ByVal soyb As Integer, ByVal vixa As Integer, ByVal viya As Integer, ByVal vixb As Integer, ByVal viyb As Integer, ByVal voxa As Integer, ByVal voya As Integer, ByVal voxb As Integer, ByVal voyb As Integer, ByVal bxa As Integer, ByVal bya As Integer, ByVal bxb As Integer, ByVal byb As Integer) As Norvivex.StatusMessage

        ''' <summary>
        ''' This and the following Update operations use Decimal, which is serialized as an exact
        ''' decimal. A value such as 12.5 therefore arrives without the binary rounding that the
        ''' Double arguments of GetMehrpreise can carry.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateFingerprint", ReplyAction:="http://tempuri.org/IService/UpdateFingerprintResponse")>  _
        Function UpdateFingerprint(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal b As Decimal, ByVal h As Decimal, ByVal r As Decimal, ByVal t As Decimal, ByVal v As Decimal) As Norvivex.StatusMessage

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateGriffmontage", ReplyAction:="http://tempuri.org/IService/UpdateGriffmontageResponse")>  _
        Function UpdateGriffmontage(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal s As Decimal, ByVal t As Decimal) As Norvivex.StatusMessage

        ''' <summary>
        ''' The three measurements ga, gd and gc are all Decimal in a fixed order, so the compiler
        ''' cannot detect them being passed out of sequence.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateKundenseitigeGriffmontage", ReplyAction:="http://tempuri.org/IService/UpdateKundenseitigeGriffmontageResponse")>  _
        Function UpdateKundenseitigeGriffmontage(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal ga As Decimal, ByVal gd As Decimal, ByVal gc As Decimal) As Norvivex.StatusMessage

        ''' <summary>
        ''' The types are mixed: v1 to v5 and t are Decimal, then comes the string bohrung, then the
        ''' Decimals dl and ddb, and finally the Boolean pz. Positional calls must follow exactly
        ''' this sequence.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdateGriffbohrung", ReplyAction:="http://tempuri.org/IService/UpdateGriffbohrungResponse")>  _
        Function UpdateGriffbohrung(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal v1 As Decimal, ByVal v2 As Decimal, ByVal v3 As Decimal, ByVal v4 As Decimal, ByVal v5 As Decimal, ByVal t As Decimal, ByVal bohrung As String, ByVal dl As Decimal, ByVal ddb As Decimal, ByVal pz As Boolean) As Norvivex.StatusMessage

        ''' <summary>
        ''' Four Decimal values, u, v, w and d, are followed by an art string, which mirrors the art
        ''' string parameter of UpdateOeffnungsart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/UpdatePzBohrung", ReplyAction:="http://tempuri.org/IService/UpdatePzBohrungResponse")>  _
        Function UpdatePzBohrung(ByVal token As String, ByVal transkey As String, ByVal pos As String, ByVal u As Decimal, ByVal v As Decimal, ByVal w As Decimal, ByVal d As Decimal, ByVal art As String) As Norvivex.StatusMessage
    End Interface

    ''' <summary>
    ''' EnumMember carries no Value here, so each member is serialized by its name. Renaming a
    ''' member changes the text on the wire, while the integers matter only inside the process. The
    ''' DataContract Name fixes the wire type name even if the VB enum is renamed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Konstruktion", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Konstruktion As Integer

        ''' <summary>
        ''' Zero is the default of any Konstruktion variable or field, so one that is never assigned
        ''' still serializes, as eingesetzt.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eingesetzt = 0

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        aufgesetzt_einseitig = 1

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        aufgesetzt_beidseitig = 2
    End Enum

    ''' <summary>
    ''' Follows the same name-based serialization rules. An Integer outside 0 to 2 cast to Material
    ''' has no matching member, and the serializer throws when it tries to send it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Material", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Material As Integer

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        kunststoff = 0

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        alu = 1

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        ganzglas = 2
    End Enum

    ''' <summary>
    ''' The numbering runs against declaration order: links is 1 and rechts is 0. The default value
    ''' of Seite is therefore rechts, not the first-declared links, and code that casts raw integers
    ''' must use these numbers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Seite", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Seite As Integer

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        links = 1

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        rechts = 0

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        innen = 2

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        aussen = 3
    End Enum

    ''' <summary>
    ''' Typ is numbered out of declaration order: ht_aussen is declared second but is 3.
    ''' Enum.GetValues returns the members sorted by value (ht_innen 0, st_links 1, st_rechts 2,
    ''' ht_aussen 3), so ht_aussen comes last. An unassigned Typ is ht_innen.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Typ", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Typ As Integer

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        ht_innen = 0

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        ht_aussen = 3

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        st_links = 1

        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        st_rechts = 2
    End Enum

End Namespace
