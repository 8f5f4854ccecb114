Option Strict On
Option Explicit On

Imports Telbetra.Construction
Imports Telbetra.Construction.Gateways

Namespace Global.Norvivex

    ''' <summary>
    ''' WCF client for IService. Each method passes its arguments unchanged to Channel, which
    ''' ClientBase opens on the first call. Calls are synchronous: the calling thread waits for the
    ''' reply or until the binding's send timeout, and then a TimeoutException is thrown. After a
    ''' communication failure the client is Faulted and can't be used again. Close on a faulted
    ''' client throws, so it has to be aborted and replaced. DebuggerStepThrough makes the debugger
    ''' step over these one-line members.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Class ServiceClient
        Inherits System.ServiceModel.ClientBase(Of IService)
        Implements IService

        ''' <summary>
        ''' The endpoint comes from the application configuration. This works only when exactly one
        ''' endpoint for IService is configured.
        ''' </summary>
        Public Sub New()
            ' Endpoint configuration is read while the object is built, so a missing or ambiguous
            ' endpoint element throws here rather than at the first service call.
            MyBase.New
        End Sub

        ''' <summary>
        ''' Picks the named endpoint element from the configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' The name has to equal the name attribute of a client endpoint element for IService.
            ' A name that matches none throws during construction.
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named endpoint's settings with its address replaced.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an EndpointAddress here, so text that is not a valid
            ' absolute URI throws during construction. Binding and behaviors still come from the
            ' named element.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' An EndpointAddress can carry an identity and headers as well as the URI, so this
            ' overload fits when the address needs more than a plain string.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Needs no configuration file, since binding and address are given in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Timeouts, message size limits and security settings all come from the passed Binding
            ' object, since no configuration element is consulted for this endpoint.
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Arguments go to Channel in IService's order. Many operations take several String
        ''' parameters in differing orders, so swapped strings compile and reach the service in the
        ''' wrong place.
        ''' </summary>
        Public Function GetTuerenKatalog(ByVal programmid As Integer, ByVal token As String) As tuerkatalogitem() Implements IService.GetTuerenKatalog
            ' Channel is the proxy that ClientBase builds for IService, not Me, so this call goes
            ' out to the service and does not recurse into the method it sits in.
            Return Me.Channel.GetTuerenKatalog(programmid, token)
        End Function

        Public Function GetTuerenKatalogWeb(ByVal programmid As Integer, ByVal token As String) As tuerkatalogitem() Implements IService.GetTuerenKatalogWeb
            ' The Web variant has exactly the same signature as GetTuerenKatalog, so calling one
            ' in place of the other compiles and the compiler cannot catch it.
            Return Me.Channel.GetTuerenKatalogWeb(programmid, token)
        End Function

        Public Function GetTueren(ByVal token As String) As model() Implements IService.GetTueren
            ' The returned array is built from the reply message. Editing its elements changes
            ' nothing on the service unless they are sent back in another call.
            Return Me.Channel.GetTueren(token)
        End Function

        Public Function GetTuer(ByVal id As Integer, ByVal token As String) As model Implements IService.GetTuer
            ' None of these methods catch anything, so a fault or transport error from the service
            ' surfaces from this line as an exception in the caller.
            Return Me.Channel.GetTuer(id, token)
        End Function

        Public Function GetFarben(ByVal farbgrid As Integer, ByVal token As String) As farbe() Implements IService.GetFarben
            ' farbgrid comes before token, the same Integer-then-String order as GetDekore and
            ' GetDesignstrukturen. GetFarbe further down takes a single id of the same type, so
            ' passing one for the other compiles.
            Return Me.Channel.GetFarben(farbgrid, token)
        End Function

        Public Function GetFarbenWeb(ByVal farbgrid As Integer, ByVal token As String) As farbe() Implements IService.GetFarbenWeb
            Return Me.Channel.GetFarbenWeb(farbgrid, token)
        End Function

        Public Function GetDekore(ByVal dekorgrid As Integer, ByVal token As String) As dekor() Implements IService.GetDekore
            ' dekorgrid and GetDekor's id are both Integer, so passing a grid value to GetDekor,
            ' or an id here, compiles.
            Return Me.Channel.GetDekore(dekorgrid, token)
        End Function

        Public Function GetDekoreWeb(ByVal dekorgrid As Integer, ByVal token As String) As dekor() Implements IService.GetDekoreWeb
            Return Me.Channel.GetDekoreWeb(dekorgrid, token)
        End Function

        Public Function GetDesignstrukturen(ByVal designstrukturgrid As Integer, ByVal token As String) As designstruktur() Implements IService.GetDesignstrukturen
            Return Me.Channel.GetDesignstrukturen(designstrukturgrid, token)
        End Function

        Public Function GetOrnamentrahmen(ByVal modelid As Integer, ByVal token As String) As ornamentrahmen() Implements IService.GetOrnamentrahmen
            ' The parameter is spelled modelid here but modellid in most model queries. The
            ' spelling changes nothing on the wire, because the message names come from IService
            ' and not from this method.
            Return Me.Channel.GetOrnamentrahmen(modelid, token)
        End Function

        Public Function GetOrnamentglaeser(ByVal glasgrpid As Integer, ByVal token As String) As glas() Implements IService.GetOrnamentglaeser
            ' glasgrpid is not a model id. GetSchmuckglaeser takes modellid and returns the same
            ' glas() type, so the results of the two look alike to callers.
            Return Me.Channel.GetOrnamentglaeser(glasgrpid, token)
        End Function

        Public Function GetOrnamentglaeserWeb(ByVal glasgrpid As Integer, ByVal token As String) As glas() Implements IService.GetOrnamentglaeserWeb
            Return Me.Channel.GetOrnamentglaeserWeb(glasgrpid, token)
        End Function

        Public Function GetSchmuckglaeser(ByVal modellid As Integer, ByVal token As String) As glas() Implements IService.GetSchmuckglaeser
            Return Me.Channel.GetSchmuckglaeser(modellid, token)
        End Function

        Public Function GetVarianten(ByVal modellid As Integer, ByVal token As String) As variante() Implements IService.GetVarianten
            Return Me.Channel.GetVarianten(modellid, token)
        End Function

        Public Function GetTuerProgramme(ByVal token As String) As tuerprogramm() Implements IService.GetTuerProgramme
            Return Me.Channel.GetTuerProgramme(token)
        End Function

        ''' <summary>
        ''' token comes first here and in the accessory, side-part and top-part queries, but last in
        ''' GetVarianten and most other model queries.
        ''' </summary>
        Public Function GetModelltypen(ByVal token As String, ByVal modellid As Integer) As modelltyp() Implements IService.GetModelltypen
            Return Me.Channel.GetModelltypen(token, modellid)
        End Function

        Public Function GetDekor(ByVal id As Integer, ByVal token As String) As dekor Implements IService.GetDekor
            Return Me.Channel.GetDekor(id, token)
        End Function

        Public Function GetFarbe(ByVal id As Integer, ByVal token As String) As farbe Implements IService.GetFarbe
            Return Me.Channel.GetFarbe(id, token)
        End Function

        Public Function GetKundenFarbenFolien(ByVal token As String) As kunden_farben_folien() Implements IService.GetKundenFarbenFolien
            Return Me.Channel.GetKundenFarbenFolien(token)
        End Function

        Public Function GetRahmen(ByVal id As Integer, ByVal token As String) As ornamentrahmen Implements IService.GetRahmen
            ' GetRahmen returns one ornamentrahmen for its own id, while GetOrnamentrahmen takes a
            ' modelid and returns an array. Both take an Integer, so they are easy to confuse.
            Return Me.Channel.GetRahmen(id, token)
        End Function

        Public Function GetStandardkonstruktion(ByVal modellid As Integer, ByVal token As String) As Standardkonfiguration Implements IService.GetStandardkonstruktion
            Return Me.Channel.GetStandardkonstruktion(modellid, token)
        End Function

        Public Function DeleteFileFromMongoDB(ByVal token As String, ByVal FileID As String) As Boolean Implements IService.DeleteFileFromMongoDB
            ' token comes first and FileID second, and both are String. Swapping them still
            ' compiles, and the service then receives the token as the file id.
            Return Me.Channel.DeleteFileFromMongoDB(token, FileID)
        End Function

        Public Function SaveFileToMongoDB(ByVal token As String, ByVal Filename As String) As String Implements IService.SaveFileToMongoDB
            ' Only the name travels as a String here and no file content. SaveFileToServer is the
            ' call that carries bytes.
            Return Me.Channel.SaveFileToMongoDB(token, Filename)
        End Function

        Public Function SaveFileDataToSQL(ByVal token As String, ByVal FileName As String, ByVal FileSize As String, ByVal Guid As String, ByVal Desc As String) As Boolean Implements IService.SaveFileDataToSQL
            ' All five arguments are String, including FileSize. A numeric size has to be turned
            ' into text by the caller, for example 2048 sent as "2048".
            Return Me.Channel.SaveFileDataToSQL(token, FileName, FileSize, Guid, Desc)
        End Function

        Public Function GetUserImages(ByVal token As String) As kundenbild() Implements IService.GetUserImages
            Return Me.Channel.GetUserImages(token)
        End Function

        Public Function DeleteUserImage(ByVal token As String, ByVal BID As Integer) As Boolean Implements IService.DeleteUserImage
            ' BID is the only non-String argument, so swapping it with token fails to compile
            ' under Option Strict On.
            Return Me.Channel.DeleteUserImage(token, BID)
        End Function

        Public Function GetTechnischeGlaeser(ByVal tglasgrpid As Integer, ByVal modellid As Integer, ByVal token As String) As technischeglaeser() Implements IService.GetTechnischeGlaeser
            ' Two Integer ids come before token, tglasgrpid and then modellid. Exchanging the two
            ' compiles.
            Return Me.Channel.GetTechnischeGlaeser(tglasgrpid, modellid, token)
        End Function

        ''' <summary>
        ''' Five Integer ids in a row, so a swap is not caught by the compiler. fakor and rabatt go
        ''' out as Double.
        ''' </summary>
        Public Function GetMehrpreise(ByVal modellid As Integer, ByVal modellgruppe As Integer, ByVal preisliste As Integer, ByVal typ As Integer, ByVal material As Integer, ByVal token As String, ByVal fakor As Double, ByVal rabatt As Double) As mehrpreisitem() Implements IService.GetMehrpreise
            ' Meaning comes only from position. In GetMehrpreise(12, 3, 1, 2, 4, t, 1.0, 0.0), 12
            ' goes as modellid and 4 as material. token sits sixth, between the Integers and the
            ' Doubles.
            Return Me.Channel.GetMehrpreise(modellid, modellgruppe, preisliste, typ, material, token, fakor, rabatt)
        End Function

        Public Function GetSockelbleche(ByVal modellid As Integer, ByVal token As String) As variante() Implements IService.GetSockelbleche
            ' GetSockelbleche, GetIndoorDesign and GetVarianten share one signature and the
            ' variante() return type. Which list comes back depends only on which method is
            ' called.
            Return Me.Channel.GetSockelbleche(modellid, token)
        End Function

        Public Function GetIndoorDesign(ByVal modellid As Integer, ByVal token As String) As variante() Implements IService.GetIndoorDesign
            Return Me.Channel.GetIndoorDesign(modellid, token)
        End Function

        Public Function GetSprossen(ByVal modellid As Integer, ByVal token As String) As sprosse() Implements IService.GetSprossen
            Return Me.Channel.GetSprossen(modellid, token)
        End Function

        Public Function NewKonfiguration(ByVal token As String) As Modellkonfiguration Implements IService.NewKonfiguration
            ' No method here keeps results or arguments. The only state between calls is the
            ' channel held by ClientBase, so the caller owns the returned object.
            Return Me.Channel.NewKonfiguration(token)
        End Function

        ''' <summary>
        ''' transkey comes before token here, while CopyKonfigurationPosition takes token first.
        ''' Both are String, so mixing them up compiles.
        ''' </summary>
        Public Function GetKonfigurationen(ByVal transkey As String, ByVal token As String) As benutzerstore() Implements IService.GetKonfigurationen
            Return Me.Channel.GetKonfigurationen(transkey, token)
        End Function

        Public Function GetKonfigurationenPosition(ByVal transkey As String, ByVal token As String, ByVal position As String) As benutzerstore Implements IService.GetKonfigurationenPosition
            ' The order is the same as GetKonfigurationen with position added third, but the
            ' result is a single benutzerstore instead of an array.
            Return Me.Channel.GetKonfigurationenPosition(transkey, token, position)
        End Function

        Public Function CopyKonfigurationPosition(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String) As Boolean Implements IService.CopyKonfigurationPosition
            ' The source pair, transkey and positions_id, comes before the target pair,
            ' new_transkey and new_position_id. Exchanging the pairs copies in the wrong direction
            ' and still compiles.
            Return Me.Channel.CopyKonfigurationPosition(token, transkey, positions_id, new_transkey, new_position_id)
        End Function

        ''' <summary>
        ''' kdtoken is a second token after the five strings of CopyKonfigurationPosition. All six
        ''' are String.
        ''' </summary>
        Public Function CopyHaendlerKonfigurationsPosition(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String, ByVal kdtoken As String) As Boolean Implements IService.CopyHaendlerKonfigurationsPosition
            Return Me.Channel.CopyHaendlerKonfigurationsPosition(token, transkey, positions_id, new_transkey, new_position_id, kdtoken)
        End Function

        Public Function DeleteKonfigurationen(ByVal transkey As String, ByVal token As String) As Boolean Implements IService.DeleteKonfigurationen
            ' The Boolean is passed on without being read. A False from the service comes back as
            ' False, not as an exception, so the caller has to check it.
            Return Me.Channel.DeleteKonfigurationen(transkey, token)
        End Function

        Public Function SaveKonfigurationen(ByVal store As benutzerstore, ByVal token As String) As Boolean Implements IService.SaveKonfigurationen
            ' store comes first and token last, the reverse of SaveKundenelement, which takes
            ' token first.
            Return Me.Channel.SaveKonfigurationen(store, token)
        End Function

        Public Function GetPaneele(ByVal modellid As Integer, ByVal token As String) As paneel() Implements IService.GetPaneele
            ' GetPaneele, GetSonderglaeser and GetGlasaufbau keep the modellid-then-token order of
            ' the model queries above.
            Return Me.Channel.GetPaneele(modellid, token)
        End Function

        Public Function GetSonderglaeser(ByVal modellid As Integer, ByVal token As String) As sonderglas() Implements IService.GetSonderglaeser
            Return Me.Channel.GetSonderglaeser(modellid, token)
        End Function

        Public Function GetGlasaufbau(ByVal modellid As Integer, ByVal token As String) As glasaufbau() Implements IService.GetGlasaufbau
            Return Me.Channel.GetGlasaufbau(modellid, token)
        End Function

        ''' <summary>
        ''' Whether email and password are encrypted on the wire depends only on the binding's
        ''' security mode.
        ''' </summary>
        Public Function Login(ByVal email As String, ByVal password As String) As String Implements IService.Login
            ' Login is the only operation in this class that takes no token argument. Its String
            ' reply passes through unchanged.
            Return Me.Channel.Login(email, password)
        End Function

        Public Function SearchTueren(ByVal token As String, ByVal query As String) As tuerkatalogitem() Implements IService.SearchTueren
            ' query goes out exactly as the caller gives it. Nothing here trims, escapes or checks
            ' it.
            Return Me.Channel.SearchTueren(token, query)
        End Function

        ''' <summary>
        ''' The whole image travels inside one message. Its size is limited by the binding's
        ''' maxReceivedMessageSize and reader quotas on the receiving side.
        ''' </summary>
        Public Function SaveFileToServer(ByVal token As String, ByVal GuidKey As String, ByVal ImageData() As Byte) As Boolean Implements IService.SaveFileToServer
            ' With a text message encoding the bytes are sent as base64. An image of 3,000,000
            ' bytes therefore adds about 4,000,000 characters to the message that the size limits
            ' are checked against.
            Return Me.Channel.SaveFileToServer(token, GuidKey, ImageData)
        End Function

        Public Function SendMail(ByVal token As String, ByVal MailRec As String) As Boolean Implements IService.SendMail
            Return Me.Channel.SendMail(token, MailRec)
        End Function

        Public Function GetKundenelemente(ByVal token As String, ByVal type As String) As kundenelemente() Implements IService.GetKundenelemente
            ' type is a plain String filter. A misspelled value is not caught here and reaches the
            ' service as given.
            Return Me.Channel.GetKundenelemente(token, type)
        End Function

        Public Function SaveKundenelement(ByVal token As String, ByVal element As kundenelemente) As Boolean Implements IService.SaveKundenelement
            ' The whole kundenelemente object is serialized into the request. The call returns
            ' only a Boolean, so the caller's instance is not updated by it.
            Return Me.Channel.SaveKundenelement(token, element)
        End Function

        Public Function DeleteKundenelement(ByVal token As String, ByVal element As kundenelemente) As Boolean Implements IService.DeleteKundenelement
            ' Like SaveKundenelement, this sends the full element rather than an id, and the
            ' Boolean reply is not inspected here.
            Return Me.Channel.DeleteKundenelement(token, element)
        End Function

        Public Function GetPulver(ByVal token As String, ByVal as400id As String) As kundenelemente() Implements IService.GetPulver
            ' GetPulver and GetFolien share one signature and the kundenelemente() return type, so
            ' calling the wrong one compiles.
            Return Me.Channel.GetPulver(token, as400id)
        End Function

        Public Function GetFolien(ByVal token As String, ByVal as400id As String) As kundenelemente() Implements IService.GetFolien
            Return Me.Channel.GetFolien(token, as400id)
        End Function

        Public Function SetSessionLog(ByVal usertoken As String, ByVal username As String, ByVal utxt As String) As Boolean Implements IService.SetSessionLog
            ' All three arguments are String and are sent without checks, so an empty utxt goes
            ' out as it is.
            Return Me.Channel.SetSessionLog(usertoken, username, utxt)
        End Function

        Public Function SessionStatus(ByVal token As String, ByVal session_token As String) As String Implements IService.SessionStatus
            ' token and session_token are both String and adjacent, so swapping them compiles. The
            ' String reply is returned without interpretation.
            Return Me.Channel.SessionStatus(token, session_token)
        End Function

        Public Function WriteErrorLog(ByVal usertoken As String, ByVal session_token As String, ByVal url As String, ByVal stacktrace As String, ByVal function_name As String) As Boolean Implements IService.WriteErrorLog
            ' On a client that has faulted after a communication failure, this call throws as
            ' well. Reporting that failure therefore needs a client instance that is still usable.
            Return Me.Channel.WriteErrorLog(usertoken, session_token, url, stacktrace, function_name)
        End Function

        Public Function GetUserRestrictions(ByVal usertoken As String) As userrestrictions Implements IService.GetUserRestrictions
            Return Me.Channel.GetUserRestrictions(usertoken)
        End Function

        Public Function GetZubehoer(ByVal token As String, ByVal modellid As Integer) As zubehoer() Implements IService.GetZubehoer
            ' token comes first and modellid second, the reverse of GetVarianten. A swapped call
            ' fails to compile under Option Strict On because Integer and String do not convert
            ' implicitly.
            Return Me.Channel.GetZubehoer(token, modellid)
        End Function

        Public Function GetZubehoerWeb(ByVal token As String, ByVal modellid As Integer) As zubehoer() Implements IService.GetZubehoerWeb
            Return Me.Channel.GetZubehoerWeb(token, modellid)
        End Function

        Public Function GetMatchedSeitenteile(ByVal token As String, ByVal modellid As Integer) As tuerkatalogitem() Implements IService.GetMatchedSeitenteile
            ' The result has the same tuerkatalogitem() element type as GetTuerenKatalog,
            ' SearchTueren and GetAktionsModelle.
            Return Me.Channel.GetMatchedSeitenteile(token, modellid)
        End Function

        Public Function GetAufsatzVarianten(ByVal token As String, ByVal modellid As Integer) As aufsatzvariante() Implements IService.GetAufsatzVarianten
            Return Me.Channel.GetAufsatzVarianten(token, modellid)
        End Function

        Public Function GetKundenpreise(ByVal token As String) As kundenpreis() Implements IService.GetKundenpreise
            Return Me.Channel.GetKundenpreise(token)
        End Function

        ''' <summary>
        ''' The name after Implements must match IService exactly. The method's own name could
        ''' differ.
        ''' </summary>
        Public Function NewPreisobjeckt(ByVal token As String) As Preisobjekt Implements IService.NewPreisobjeckt
            Return Me.Channel.NewPreisobjeckt(token)
        End Function

        Public Function NewProfilobjeckt(ByVal token As String) As Profilobjekt Implements IService.NewProfilobjeckt
            ' The spelling after Implements must match IService's member, as with NewPreisobjeckt.
            Return Me.Channel.NewProfilobjeckt(token)
        End Function

        Public Function GetKundenpreiseByType(ByVal token As String, ByVal type As String) As kundenpreis() Implements IService.GetKundenpreiseByType
            ' This adds a type String to GetKundenpreise's token-only call. Its value is passed
            ' through unchecked.
            Return Me.Channel.GetKundenpreiseByType(token, type)
        End Function

        Public Function GetModellDokumente(ByVal token As String, ByVal modellid As Integer, ByVal type As String) As dokumente() Implements IService.GetModellDokumente
            ' token and type are both String, so swapping them compiles even with modellid between
            ' them.
            Return Me.Channel.GetModellDokumente(token, modellid, type)
        End Function

        Public Function SendAnfrage(ByVal token As String, ByVal [to] As String, ByVal cc As String, ByVal text As String) As Boolean Implements IService.SendAnfrage
            ' To is a Visual Basic keyword, so the brackets are needed in both the declaration and
            ' the call. They are not part of the name.
            Return Me.Channel.SendAnfrage(token, [to], cc, text)
        End Function

        Public Function GetHaendler(ByVal token As String) As haendler Implements IService.GetHaendler
            Return Me.Channel.GetHaendler(token)
        End Function

        Public Function GetEmptyKonditionen(ByVal token As String) As Konditionenobjekt Implements IService.GetEmptyKonditionen
            Return Me.Channel.GetEmptyKonditionen(token)
        End Function

        Public Function HasAktionsModelle(ByVal token As String) As Boolean Implements IService.HasAktionsModelle
            ' HasAktionsModelle and GetAktionsModelle are separate round trips. Checking first and
            ' then fetching costs two synchronous waits on the service.
            Return Me.Channel.HasAktionsModelle(token)
        End Function

        Public Function GetAktionsModelle(ByVal token As String) As tuerkatalogitem() Implements IService.GetAktionsModelle
            Return Me.Channel.GetAktionsModelle(token)
        End Function

        Public Function GetProfilhersteller(ByVal token As String) As profilhersteller() Implements IService.GetProfilhersteller
            Return Me.Channel.GetProfilhersteller(token)
        End Function

        Public Function GetKundenKataloge(ByVal token As String) As kunden_katalog() Implements IService.GetKundenKataloge
            Return Me.Channel.GetKundenKataloge(token)
        End Function

        Public Function GetKundenKatalogTueren(ByVal token As String, ByVal katalog_id As Integer) As tuerkatalogitem() Implements IService.GetKundenKatalogTueren
            Return Me.Channel.GetKundenKatalogTueren(token, katalog_id)
        End Function

        ''' <summary>
        ''' The Update operations answer with a StatusMessage rather than a Boolean.
        ''' </summary>
        Public Function UpdateDin(token As String, transkey As String, pos As String, din As String) As StatusMessage Implements IService.UpdateDin
            ' The StatusMessage is returned unread. An error status is not turned into an
            ' exception here, so each caller must inspect it.
            Return Me.Channel.UpdateDin(token, transkey, pos, din)
        End Function

        Public Function UpdateOeffnungsart(token As String, transkey As String, pos As String, art As String) As StatusMessage Implements IService.UpdateOeffnungsart
            ' All four arguments are String, so any swap among token, transkey, pos and art
            ' compiles.
            Return Me.Channel.UpdateOeffnungsart(token, transkey, pos, art)
        End Function

        ''' <summary>
        ''' Twenty Integer grid values follow the three strings, with nothing but position to tell
        ''' them apart. Their order must match IService exactly.
        ''' </summary>
        Public Function UpdateRaster(token As String, transkey As String, pos As String, sixa As Integer, siya As Integer, sixb As Integer, siyb As Integer, soxa As Integer, soya As Integer, soxb As Integer, soyb As Integer, vixa As Integer, viya As Integer, vixb As Integer, viyb As Integer, voxa As Integer, voya As Integer, voxb As Integer, voyb As Integer, bxa As Integer, bya As Integer, bxb As Integer, byb As Integer) As StatusMessage Implements IService.UpdateRaster
            ' The twenty values form five groups of four, prefixed si, so, vi, vo and b, each
            ' ordered xa, ya, xb, yb. So the fifth Integer is soxa and the last is byb.
            Return Me.Channel.UpdateRaster(token, transkey, pos, sixa, siya, sixb, siyb, soxa, soya, soxb, soyb, vixa, viya, vixb, viyb, voxa, voya, voxb, voyb, bxa, bya, bxb, byb)
        End Function

        ''' <summary>
        ''' Decimal values are sent as exact decimals, unlike the Double factors in GetMehrpreise.
        ''' </summary>
        Public Function UpdateFingerprint(token As String, transkey As String, pos As String, b As Decimal, h As Decimal, r As Decimal, t As Decimal, v As Decimal) As StatusMessage Implements IService.UpdateFingerprint
            ' The five Decimals go in the order b, h, r, t, v. Any permutation of them compiles.
            Return Me.Channel.UpdateFingerprint(token, transkey, pos, b, h, r, t, v)
        End Function

        Public Function UpdateGriffmontage(token As String, transkey As String, pos As String, s As Decimal, t As Decimal) As StatusMessage Implements IService.UpdateGriffmontage
            Return Me.Channel.UpdateGriffmontage(token, transkey, pos, s, t)
        End Function

        Public Function UpdateKundenseitigeGriffmontage(token As String, transkey As String, pos As String, ga As Decimal, gd As Decimal, gc As Decimal) As StatusMessage Implements IService.UpdateKundenseitigeGriffmontage
            ' The order is ga, gd, gc, not alphabetical. A caller going by letter order would swap
            ' gd and gc without a compiler error.
            Return Me.Channel.UpdateKundenseitigeGriffmontage(token, transkey, pos, ga, gd, gc)
        End Function

        ''' <summary>
        ''' bohrung is the only String after the Decimal values, and pz is the last argument.
        ''' </summary>
        Public Function UpdateGriffbohrung(token As String, transkey As String, pos As String, v1 As Decimal, v2 As Decimal, v3 As Decimal, v4 As Decimal, v5 As Decimal, t As Decimal, bohrung As String, dl As Decimal, ddb As Decimal, pz As Boolean) As StatusMessage Implements IService.UpdateGriffbohrung
            ' With the three leading Strings this makes thirteen arguments. A Decimal placed in
            ' bohrung's slot fails to compile under Option Strict On, but v1 to v5, t, dl and ddb
            ' can be swapped freely.
            Return Me.Channel.UpdateGriffbohrung(token, transkey, pos, v1, v2, v3, v4, v5, t, bohrung, dl, ddb, pz)
        End Function

        Public Function UpdatePzBohrung(token As String, transkey As String, pos As String, u As Decimal, v As Decimal, w As Decimal, d As Decimal, art As String) As StatusMessage Implements IService.UpdatePzBohrung
            ' art is a String after the four Decimals u, v, w and d, so only a misplacement
            ' involving art or the leading Strings is caught by the compiler.
            Return Me.Channel.UpdatePzBohrung(token, transkey, pos, u, v, w, d, art)
        End Function

    End Class

End Namespace
