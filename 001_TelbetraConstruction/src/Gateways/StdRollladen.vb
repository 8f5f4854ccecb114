Namespace Gateways.StdRollladen
    ''' <summary>
    ''' Roller shutter master data of the application server.
    ''' </summary>
    Public Interface IStdRollladenGateway
        Function GetTimeStamp(request As [Global].GetTimeStampRequest) As [Global].GetTimeStampResult
        Function GetRollladenSystem(request As [Global].RollladensystemRequest) As [Global].RollladensystemResult
        Function GetKastensystem(request As [Global].KastensystemRequest) As [Global].KastensystemResult
        Function GetPanzersystem(request As [Global].PanzersystemRequest) As [Global].PanzersystemResult
        Function GetBediensystem(request As [Global].BediensystemRequest) As [Global].BediensystemResult
        Function GetAnschlussOben(request As [Global].AnschlussObenRequest) As [Global].AnschlussObenResult
        Function GetAnschlussUnten(request As [Global].AnschlussUntenRequest) As [Global].AnschlussUntenResult
        Function GetKastenRGB(request As [Global].KastenRGBRequest) As [Global].KastenRGBResult
        Function GetAusfNrZusatz(request As [Global].AusfNrZusatzRequest) As [Global].AusfNrZusatzResult
        Function GetAusfuehrungProfil(request As [Global].AusfuehrungProfilRequest) As [Global].AusfuehrungProfilResult
        Function GetProfileKasten(request As [Global].ProfileKastenRequest) As [Global].ProfileKastenResult
        Function GetProfilePanzer(request As [Global].ProfilePanzerRequest) As [Global].ProfilePanzerResult
        Function GetRollladenleiste(request As [Global].RollladenleisteRequest) As [Global].RollladenleisteResult
        Function GetRollladenprofil(request As [Global].RollladenprofilRequest) As [Global].RollladenprofilResult
    End Interface

    ''' <summary>
    ''' Each method passes m_Channel.Call three things: s_Name as the service, the operation name as
    ''' a string literal, and the request unchanged. It returns the value typed as that operation's
    ''' result. Nothing is cached, checked or caught here, so any exception from the channel reaches
    ''' the caller as is. The class is Friend, so code outside the assembly reaches it only through
    ''' IStdRollladenGateway.
    ''' </summary>
    Friend NotInheritable Class StdRollladenGateway
        Implements IStdRollladenGateway

        ''' <summary>
        ''' This service name is passed as the first argument of every call in this class, so
        ''' changing it changes the service for all fourteen operations at once.
        ''' </summary>
        Private Const s_Name As String = "StdRollladen"
        ''' <summary>
        ''' The channel is assigned once in the constructor and never replaced. The constructor
        ''' stores it without any check.
        ''' </summary>
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetTimeStamp(request As [Global].GetTimeStampRequest) As [Global].GetTimeStampResult Implements IStdRollladenGateway.GetTimeStamp
            ' The operation name is a literal that is separate from the method name. Renaming a
            ' method here or in the interface therefore leaves the name passed to the channel as
            ' it was.
            Return m_Channel.Call(Of [Global].GetTimeStampResult)(s_Name, "GetTimeStamp", request)
        End Function

        ''' <summary>
        ''' The literal and the method name write RollladenSystem with a capital S, while the
        ''' request and result types write Rollladensystem. The channel receives the literal, not
        ''' the type name.
        ''' </summary>
        Public Function GetRollladenSystem(request As [Global].RollladensystemRequest) As [Global].RollladensystemResult Implements IStdRollladenGateway.GetRollladenSystem
            Return m_Channel.Call(Of [Global].RollladensystemResult)(s_Name, "GetRollladenSystem", request)
        End Function

        Public Function GetKastensystem(request As [Global].KastensystemRequest) As [Global].KastensystemResult Implements IStdRollladenGateway.GetKastensystem
            Return m_Channel.Call(Of [Global].KastensystemResult)(s_Name, "GetKastensystem", request)
        End Function

        Public Function GetPanzersystem(request As [Global].PanzersystemRequest) As [Global].PanzersystemResult Implements IStdRollladenGateway.GetPanzersystem
            Return m_Channel.Call(Of [Global].PanzersystemResult)(s_Name, "GetPanzersystem", request)
        End Function

        Public Function GetBediensystem(request As [Global].BediensystemRequest) As [Global].BediensystemResult Implements IStdRollladenGateway.GetBediensystem
            Return m_Channel.Call(Of [Global].BediensystemResult)(s_Name, "GetBediensystem", request)
        End Function

        Public Function GetAnschlussOben(request As [Global].AnschlussObenRequest) As [Global].AnschlussObenResult Implements IStdRollladenGateway.GetAnschlussOben
            Return m_Channel.Call(Of [Global].AnschlussObenResult)(s_Name, "GetAnschlussOben", request)
        End Function

        Public Function GetAnschlussUnten(request As [Global].AnschlussUntenRequest) As [Global].AnschlussUntenResult Implements IStdRollladenGateway.GetAnschlussUnten
            Return m_Channel.Call(Of [Global].AnschlussUntenResult)(s_Name, "GetAnschlussUnten", request)
        End Function

        Public Function GetKastenRGB(request As [Global].KastenRGBRequest) As [Global].KastenRGBResult Implements IStdRollladenGateway.GetKastenRGB
            ' GetKastenRGB is the only operation in this gateway whose result carries a Boolean
            ' CallReturn beside its data.
            Return m_Channel.Call(Of [Global].KastenRGBResult)(s_Name, "GetKastenRGB", request)
        End Function

        Public Function GetAusfNrZusatz(request As [Global].AusfNrZusatzRequest) As [Global].AusfNrZusatzResult Implements IStdRollladenGateway.GetAusfNrZusatz
            Return m_Channel.Call(Of [Global].AusfNrZusatzResult)(s_Name, "GetAusfNrZusatz", request)
        End Function

        Public Function GetAusfuehrungProfil(request As [Global].AusfuehrungProfilRequest) As [Global].AusfuehrungProfilResult Implements IStdRollladenGateway.GetAusfuehrungProfil
            Return m_Channel.Call(Of [Global].AusfuehrungProfilResult)(s_Name, "GetAusfuehrungProfil", request)
        End Function

        Public Function GetProfileKasten(request As [Global].ProfileKastenRequest) As [Global].ProfileKastenResult Implements IStdRollladenGateway.GetProfileKasten
            Return m_Channel.Call(Of [Global].ProfileKastenResult)(s_Name, "GetProfileKasten", request)
        End Function

        Public Function GetProfilePanzer(request As [Global].ProfilePanzerRequest) As [Global].ProfilePanzerResult Implements IStdRollladenGateway.GetProfilePanzer
            Return m_Channel.Call(Of [Global].ProfilePanzerResult)(s_Name, "GetProfilePanzer", request)
        End Function

        Public Function GetRollladenleiste(request As [Global].RollladenleisteRequest) As [Global].RollladenleisteResult Implements IStdRollladenGateway.GetRollladenleiste
            Return m_Channel.Call(Of [Global].RollladenleisteResult)(s_Name, "GetRollladenleiste", request)
        End Function

        Public Function GetRollladenprofil(request As [Global].RollladenprofilRequest) As [Global].RollladenprofilResult Implements IStdRollladenGateway.GetRollladenprofil
            Return m_Channel.Call(Of [Global].RollladenprofilResult)(s_Name, "GetRollladenprofil", request)
        End Function

    End Class
End Namespace

Namespace Gateways.StdRollladen.[Global]

    ' Requests ------------------------------------------------------------------

    ''' <summary>
    ''' A look-up by service id, manufacturer, language and short term (Kbez).
    ''' </summary>
    Public MustInherit Class StammdatenRequest
        Inherits GatewayRequest

        ''' <summary>
        ''' The four values are stored as given and none is checked, so Nothing or empty strings are
        ''' passed on as they are. Each derived request decides what goes into Kbez:
        ''' RollladensystemRequest puts its system argument there, and KastenRGBRequest puts its
        ''' ausfNr there.
        ''' </summary>
        Protected Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            Me.Service = service
            Me.Hersteller = hersteller
            Me.Sprache = sprache
            Me.Kbez = kbez
        End Sub

        Public Property Service As Integer
        Public Property Hersteller As String
        Public Property Sprache As String
        ''' <summary>
        ''' Kbez is the one key slot shared by all these look-ups. What it holds depends on the
        ''' derived request's constructor.
        ''' </summary>
        Public Property Kbez As String
    End Class

    ''' <summary>
    ''' This request adds nothing to GatewayRequest and has only the implicit parameterless
    ''' constructor, so New GetTimeStampRequest() is all a call needs.
    ''' </summary>
    Public Class GetTimeStampRequest
        Inherits GatewayRequest
    End Class

    Public Class RollladensystemRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' The system short term goes into the inherited Kbez property, because this request has no
        ''' System property of its own. For example, New RollladensystemRequest(1, "H", "DE", "S1")
        ''' gives Service 1, Hersteller "H", Sprache "DE" and Kbez "S1".
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, sprache As String, system As String)
            MyBase.New(service, hersteller, sprache, system)
        End Sub
    End Class

    Public Class KastensystemRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' Like the Panzer, Bedien, Rollladenleiste and Rollladenprofil requests below, this class
        ''' adds nothing to StammdatenRequest. The distinct type only selects which gateway method
        ''' accepts it.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
        End Sub
    End Class

    Public Class PanzersystemRequest
        Inherits StammdatenRequest
        Public Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
        End Sub
    End Class

    Public Class BediensystemRequest
        Inherits StammdatenRequest
        Public Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
        End Sub
    End Class

    Public Class RollladenleisteRequest
        Inherits StammdatenRequest
        Public Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
        End Sub
    End Class

    Public Class RollladenprofilRequest
        Inherits StammdatenRequest
        Public Sub New(service As Integer, hersteller As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
        End Sub
    End Class

    Public Class AnschlussObenRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' The parameter order is system then kbez, while the base takes kbez last. system goes
        ''' into System and kbez into Kbez: New AnschlussObenRequest(1, "H", "DE", "S1", "A1") gives
        ''' System "S1" and Kbez "A1". Swapping the two strings still compiles but sends the keys
        ''' the wrong way round.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, sprache As String, system As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
            Me.System = system
        End Sub
        Public Property System As String
    End Class

    Public Class AnschlussUntenRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' This has the same shape and argument order as AnschlussObenRequest. The two differ only
        ''' in type, and so in which gateway method takes them.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, sprache As String, system As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
            Me.System = system
        End Sub
        Public Property System As String
    End Class

    Public Class ProfileKastenRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' The kastensystem argument is stored under the generic name System, the same property
        ''' name the Anschluss requests use. ProfilePanzerRequest does the same with panzersystem.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, sprache As String, kastensystem As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
            Me.System = kastensystem
        End Sub
        Public Property System As String
    End Class

    Public Class ProfilePanzerRequest
        Inherits StammdatenRequest
        Public Sub New(service As Integer, hersteller As String, sprache As String, panzersystem As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
            Me.System = panzersystem
        End Sub
        Public Property System As String
    End Class

    Public Class KastenRGBRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' Sprache is always Nothing here and ausfNr travels in Kbez, so this request carries no
        ''' language. For example, New KastenRGBRequest(1, "H", "A7") gives Sprache Nothing and Kbez
        ''' "A7".
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, ausfNr As String)
            MyBase.New(service, hersteller, Nothing, ausfNr)
        End Sub
    End Class

    Public Class AusfNrZusatzRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' As in KastenRGBRequest, Sprache is Nothing and ausfNr goes into Kbez. profilArt is the
        ''' only extra key.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, profilArt As String, ausfNr As String)
            MyBase.New(service, hersteller, Nothing, ausfNr)
            Me.ProfilArt = profilArt
        End Sub
        Public Property ProfilArt As String
    End Class

    Public Class AusfuehrungProfilRequest
        Inherits StammdatenRequest
        ''' <summary>
        ''' Unlike the two requests above, ausfNr goes into its own AusfNr property, and Kbez
        ''' receives the separate kbez argument. The order is profilArt, ausfNr, sprache, kbez,
        ''' which differs from the base order, so positional calls must follow this signature.
        ''' </summary>
        Public Sub New(service As Integer, hersteller As String, profilArt As String, ausfNr As String, sprache As String, kbez As String)
            MyBase.New(service, hersteller, sprache, kbez)
            Me.ProfilArt = profilArt
            Me.AusfNr = ausfNr
        End Sub
        Public Property ProfilArt As String
        Public Property AusfNr As String
    End Class

    ' Results -------------------------------------------------------------------

    Public Class GetTimeStampResult
        ''' <summary>
        ''' Timestamp is a String, not a date type. Any parsing is left to the caller.
        ''' </summary>
        Public Property Timestamp As String
    End Class

    Public Class RollladensystemResult
        ''' <summary>
        ''' Each single-record result wraps one object. That object is a reference-type property, so
        ''' it is Nothing whenever it was never assigned, and callers reading through it need a
        ''' Nothing check.
        ''' </summary>
        Public Property Rollladensystem As RollladensystemOut
    End Class

    Public Class KastensystemResult
        Public Property Kastensystem As KastensystemOut
    End Class

    Public Class PanzersystemResult
        Public Property Panzersystem As PanzersystemOut
    End Class

    Public Class BediensystemResult
        Public Property Bediensystem As BediensystemOut
    End Class

    Public Class AnschlussObenResult
        Public Property AnschlussOben As AnschlussObenOut
    End Class

    Public Class AnschlussUntenResult
        Public Property AnschlussUnten As AnschlussUntenOut
    End Class

    Public Class KastenRGBResult
        ''' <summary>
        ''' CallReturn is a plain Boolean, so it reads False if it was never assigned. RGB is a
        ''' separate object that can be Nothing.
        ''' </summary>
        Public Property CallReturn As Boolean
        Public Property RGB As RGBOut
    End Class

    Public Class AusfNrZusatzResult
    End Class

    Public Class AusfuehrungProfilResult
    End Class

    Public Class ProfileKastenResult
    End Class

    Public Class ProfilePanzerResult
    End Class

    Public Class RollladenleisteResult
    End Class

    Public Class RollladenprofilResult
    End Class

    ' Data ----------------------------------------------------------------------

    ''' <summary>
    ''' What every master data record carries: short term, whether it exists, names and print texts.
    ''' </summary>
    Public MustInherit Class StammdatenOut
        Public Property Kbez As String
        ''' <summary>
        ''' Exist is a nullable Integer rather than a Boolean, so it has three states: Nothing, 0
        ''' and any other number. Tests on it must handle Nothing first.
        ''' </summary>
        Public Property Exist As Integer?
        Public Property Bez As String
        Public Property Drucktext As String
        Public Property Drucktext2 As String
    End Class

    Public Class RollladensystemOut
        Inherits StammdatenOut
        ''' <summary>
        ''' Every numeric field in the Out classes of this file is nullable, so an absent value
        ''' stays Nothing and can be told apart from 0.
        ''' </summary>
        Public Property Profilgruppe As String
        Public Property Materialbezug As Integer?
        Public Property PreistabBezug As Integer?
        Public Property Panzerzugabe As Double?
        Public Property ProfilVerstKuerzung As Double?
        Public Property ProfilVerstAb As Double?
        Public Property BmodiFuehrung As Integer?
        Public Property Kastenvermassung As Integer?
        Public Property Kastenpanzerteilung As Integer?
        Public Property SkizzeKastenErf As Integer?
        Public Property SkizzeKastenFert As Integer?
        Public Property SkizzePanzerErf As Integer?
        Public Property SkizzePanzerFert As Integer?
        Public Property SkizzeBedienKastenErf As Integer?
        Public Property SkizzeBedienKastenFert As Integer?
        Public Property SkizzeBedienRahmenErf As Integer?
        Public Property SkizzeBedienRahmenFert As Integer?
        ''' <summary>
        ''' Beyond its own values, a system record nests Fuehrungsdaten and Systemzuordnung.
        ''' Systemzuordnung holds arrays of KastensystemOut, PanzersystemOut and BediensystemOut,
        ''' the same record types that GetKastensystem, GetPanzersystem and GetBediensystem return.
        ''' </summary>
        Public Property Fuehrungsdaten As FuehrungsdatenOut
        Public Property Systemzuordnung As SystemzuordnungOut
    End Class

    Public Class FuehrungsdatenOut
        Public Property Materialbezug As Integer?
        Public Property MinLichte As Double?
        Public Property MinSichtbreite As Double?
        Public Property Panzerluft As Double?
        ''' <summary>
        ''' Aussen is a single FuehrungsleistenOut, while Pfosten and Kopplung each hold a left and
        ''' a right one. The same rail shape can therefore appear up to five times per system.
        ''' </summary>
        Public Property Aussen As FuehrungsleistenOut
        Public Property Pfosten As FuehrungPfostenKopplungOut
        Public Property Kopplung As FuehrungPfostenKopplungOut
    End Class

    ''' <summary>
    ''' The guide rails of one side: guide, additional and top rail, and the accessory article.
    ''' </summary>
    Public Class FuehrungsleistenOut
        ''' <summary>
        ''' All three rail slots use LeisteOut, which adds nothing to StammdatenOut. Each rail
        ''' therefore has only a short term, Exist, names and print texts.
        ''' </summary>
        Public Property Fuehrungsleiste As LeisteOut
        Public Property Zusatzleiste As LeisteOut
        Public Property Aufsatzleiste As LeisteOut
        Public Property Zubehoer As ZubehoerOut
    End Class

    Public Class FuehrungPfostenKopplungOut
        Public Property SitzFuehrungPfKopp As Integer?
        Public Property Links As FuehrungsleistenOut
        Public Property Rechts As FuehrungsleistenOut
    End Class

    Public Class LeisteOut
        Inherits StammdatenOut
    End Class

    Public Class ZubehoerOut
        ''' <summary>
        ''' The accessory is referenced only by its article number string, not by a nested record.
        ''' </summary>
        Public Property ArtNr As String
    End Class

    Public Class SystemzuordnungOut
        Public Property Kastensysteme As KastensystemOut()
        Public Property Panzersysteme As PanzersystemOut()
        Public Property Bediensysteme As BediensystemOut()

        ''' <summary>
        ''' Each Get function returns the property's array itself, not a copy, so element changes
        ''' made through it are seen through the property too. It returns Nothing when the property
        ''' was never set. Every GetX function in this file works the same way.
        ''' </summary>
        Public Function GetKastensysteme() As KastensystemOut()
            Return Kastensysteme
        End Function

        Public Function GetPanzersysteme() As PanzersystemOut()
            Return Panzersysteme
        End Function

        Public Function GetBediensysteme() As BediensystemOut()
            Return Bediensysteme
        End Function
    End Class

    Public Class KastensystemOut
        Inherits StammdatenOut
        Public Property Standard As Integer?
        Public Property SkizzenNr As String
        Public Property Profilgruppe As String
        Public Property Materialbezug As Integer?
        Public Property BezugKastenLg As Integer?
        Public Property Kastenkorrektur As Double?
        Public Property AbzugVerst As Double?
        Public Property BezugGrenzmass As Integer?
        ''' <summary>
        ''' The nesting runs from KastensystemOut through KastenOut to PanzerhoeheOut. Finding a
        ''' maximum armour height means walking Kasten and then Panzerhoehen, and either array may
        ''' be Nothing.
        ''' </summary>
        Public Property Kasten As KastenOut()

        Public Function GetKasten() As KastenOut()
            Return Kasten
        End Function
    End Class

    Public Class KastenOut
        Inherits StammdatenOut
        Public Property BmodiKasten As Integer?
        Public Property Kastenhoehe As Double?
        Public Property Kastentiefe As Double?
        Public Property Kasteneinstand As Double?
        Public Property Panzerzugabe As Double?
        Public Property MaxKastenbreite As Double?
        Public Property MaxPanzerflaeche As Double?
        Public Property Aussenprofil As String
        Public Property Panzerhoehen As PanzerhoeheOut()

        Public Function GetPanzerhoehen() As PanzerhoeheOut()
            Return Panzerhoehen
        End Function
    End Class

    Public Class PanzerhoeheOut
        ''' <summary>
        ''' Panzersystem and Panzer are plain strings, not PanzersystemOut or PanzerOut objects.
        ''' Linking an entry to those records takes a look-up by value in the caller.
        ''' </summary>
        Public Property Panzersystem As String
        Public Property Panzer As String
        Public Property MaxPanzerhoehe As Double?
    End Class

    Public Class PanzersystemOut
        Inherits StammdatenOut
        Public Property Standard As Integer?
        Public Property Profilgruppe As String
        Public Property Materialbezug As Integer?
        Public Property Panzer As PanzerOut()

        Public Function GetPanzer() As PanzerOut()
            Return Panzer
        End Function
    End Class

    Public Class PanzerOut
        Inherits StammdatenOut
        Public Property BmodiPanzer As Integer?
        Public Property Endstab As Integer?
        Public Property Gewicht As Double?
        Public Property MaxPanzerbreite As Double?
        Public Property MaxPanzerhoehe As Double?
        Public Property MaxPanzerflaeche As Double?
    End Class

    Public Class BediensystemOut
        Inherits StammdatenOut
        Public Property Standard As Integer?
        Public Property Profilgruppe As String
        Public Property Materialbezug As Integer?
        Public Property SkizzenNr As String
        Public Property Skizzenbreite As Integer?
        Public Property Skizzenhoehe As Integer?
        Public Property VstKuerzung As Double?
        Public Property VstBeidseitig As Integer?
        ''' <summary>
        ''' A system record reaches down through Bedienungen to each operation's Welle profile and
        ''' its array of BedienArtikelOut.
        ''' </summary>
        Public Property Bedienungen As BedienungOut()

        Public Function GetBedienungen() As BedienungOut()
            Return Bedienungen
        End Function
    End Class

    Public Class BedienungOut
        Inherits StammdatenOut
        Public Property MaxBreite As Double?
        Public Property MaxHoehe As Double?
        Public Property MaxFlaeche As Double?
        Public Property MaxGewicht As Double?
        Public Property BedienKz As String
        Public Property BmodiBedienung As Integer?
        Public Property AbzugBedienseite As Double?
        Public Property AbzugTeilungMitte As Double?
        Public Property AbzugEndseite As Double?
        Public Property Bearbeitungsvorgabe As String
        ''' <summary>
        ''' Welle is typed KastenprofilOut, so it brings its own Zusatzprofile and VstTabellen
        ''' arrays along.
        ''' </summary>
        Public Property Welle As KastenprofilOut
        Public Property Artikel As BedienArtikelOut()

        Public Function GetArtikel() As BedienArtikelOut()
            Return Artikel
        End Function
    End Class

    Public Class BedienArtikelOut
        Public Property ArtNr As String
        Public Property ZulBedienseite As Integer?
        Public Property Menge As Integer?
    End Class

    ''' <summary>
    ''' A profile of the shutter (box, armour or reinforcement profile): colour code, unit, sketch and
    ''' finished dimensions.
    ''' </summary>
    Public Class VerstaerkungOut
        Inherits StammdatenOut
        ''' <summary>
        ''' VerstaerkungOut is the shared base of KastenprofilOut and PanzerprofilOut, and the
        ''' element type in VstLaengeOut. A reinforcement entry therefore has colour, unit, sketch
        ''' and finished dimensions, but none of the MechAbw, TechAbw or Gewicht fields the derived
        ''' profiles add.
        ''' </summary>
        Public Property FarbKz As Integer?
        Public Property Mengeneinheit As String
        Public Property MengeneinheitNr As Integer?
        Public Property SkizzenNr As String
        Public Property SkizzenBereich As String
        Public Property Fertigbreite As Double?
        Public Property Fertigdicke As Double?
    End Class

    Public Class KastenprofilOut
        Inherits VerstaerkungOut
        ''' <summary>
        ''' MechAbw, TechAbw and Gewicht are declared again in PanzerprofilOut instead of in the
        ''' base. Code that reads them must handle the two types separately.
        ''' </summary>
        Public Property MechAbw As Double?
        Public Property TechAbw As Double?
        Public Property Gewicht As Double?
        Public Property Zusatzprofile As ZusatzprofilOut()
        Public Property VstTabellen As VstTabelleOut()

        Public Function GetZusatzprofile() As ZusatzprofilOut()
            Return Zusatzprofile
        End Function

        Public Function GetVstTabellen() As VstTabelleOut()
            Return VstTabellen
        End Function
    End Class

    Public Class PanzerprofilOut
        Inherits VerstaerkungOut
        ''' <summary>
        ''' Deckbreite is the one field PanzerprofilOut has that KastenprofilOut lacks.
        ''' PanzerprofilOut in turn has no VstTabellen.
        ''' </summary>
        Public Property Deckbreite As Double?
        Public Property MechAbw As Double?
        Public Property TechAbw As Double?
        Public Property Gewicht As Double?
        Public Property Zusatzprofile As ZusatzprofilOut()

        Public Function GetZusatzprofile() As ZusatzprofilOut()
            Return Zusatzprofile
        End Function
    End Class

    Public Class ZusatzprofilOut
        Inherits StammdatenOut
        ''' <summary>
        ''' Formel is kept as text, and nothing in this file evaluates it.
        ''' </summary>
        Public Property Formel As String
    End Class

    Public Class VstTabelleOut
        ''' <summary>
        ''' A table is identified by TabNr. Each of its Laengen pairs a nullable Bis value with one
        ''' VerstaerkungOut, kept in the order delivered, since nothing here sorts them.
        ''' </summary>
        Public Property TabNr As Integer?
        Public Property Bez As String
        Public Property Laengen As VstLaengeOut()

        Public Function GetLaengen() As VstLaengeOut()
            Return Laengen
        End Function
    End Class

    Public Class VstLaengeOut
        Public Property Bis As Double?
        Public Property Verstaerkung As VerstaerkungOut
    End Class

    Public Class AnschlussObenOut
        Inherits StammdatenOut
        Public Property Materialbezug As Integer?
        ''' <summary>
        ''' Three formula strings (Fuehrung, Abroll, Flatter) are each paired with a nullable
        ''' correction value. The formulas stay text here.
        ''' </summary>
        Public Property FormelFuehrung As String
        Public Property KorrekturFuehrung As Double?
        Public Property FormelAbroll As String
        Public Property KorrekturAbroll As Double?
        Public Property FormelFlatter As String
        Public Property KorrekturFlatter As Double?
        Public Property Absetzmass As Double?
        ''' <summary>
        ''' Abrollprofil and Flatterleiste reuse LeisteOut, the same plain record as the guide
        ''' rails.
        ''' </summary>
        Public Property Abrollprofil As LeisteOut
        Public Property Flatterleiste As LeisteOut
    End Class

    Public Class AnschlussUntenOut
        Inherits StammdatenOut
        ''' <summary>
        ''' AnschlussUntenOut keeps only the Fuehrung formula and correction pair of
        ''' AnschlussObenOut, and adds Schnittwinkel.
        ''' </summary>
        Public Property FormelFuehrung As String
        Public Property KorrekturFuehrung As Double?
        Public Property Schnittwinkel As Double?
    End Class

    Public Class RGBOut
        ''' <summary>
        ''' The colour components are strings, unlike the Integer? Red, Green and Blue of the
        ''' Technic2D colour result. Callers must convert them and handle text that does not parse.
        ''' </summary>
        Public Property Rot As String
        Public Property Gruen As String
        Public Property Blau As String
    End Class

End Namespace
