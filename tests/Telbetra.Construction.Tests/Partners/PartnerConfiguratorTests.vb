Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Partners

    ''' <summary>
    ''' Fetch, copy and delete of door-leaf configurations against the partner stand-in that .ci/run
    ''' starts, one partner of each protocol: Norvivex (WCF), Dormenia (SOAP 1.1), DPI (XmlSerializer SOAP).
    ''' One class, so the module tables the jobs fill are never used by two tests at once.
    ''' </summary>
    Public Class PartnerConfiguratorTests

        ''' <summary>
        ''' PruefeFeld expects these picture bytes, which Ablegen uploads, back unchanged in BSjpg.
        ''' </summary>
        Private Shared ReadOnly s_Jpg As Byte() = {&HFF, &HD8, &HFF, &HE0, 1, 2, 3, 4}

        ''' <summary>
        ''' In the test runner's domain there is no entry assembly, and Mono's settings provider then reads
        ''' the settings of System.dll's config instead of this test's; so the partner addresses of this
        ''' test's config are handed to part 001's settings before a Web* module makes its client.
        ''' </summary>
        Shared Sub New()
            ' The settings class is reached by reflection through its type name and its shared
            ' Default property; the shared constructor runs before the first test, so the clients
            ' are built with these addresses.
            Dim settings = CType(GetType(WebNorvivex).Assembly.GetType("Telbetra.Construction.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            For Each sName In {"NorvivexConfiguratorAddress", "DormeniaConfiguratorAddress", "TorvavikConfigurationAddress", "DpiConfigurationAddress"}
                settings(sName) = New Uri(Adresse(sName))
            Next
        End Sub

        ''' <summary>
        ''' The address the client of a partner uses, as the test's configuration sets it.
        ''' </summary>
        Private Shared Function Adresse(psName As String) As String
            ' Reads the setting's text from the test's own configuration file.
            Dim section = CType(ConfigurationManager.GetSection("applicationSettings/Telbetra.Construction.My.MySettings"), ClientSettingsSection)
            Return section.Settings.Get(psName).Value.ValueXml.InnerText
        End Function

        ''' <summary>
        ''' Gives the partner a configuration, as the user's work in its web page does, and its picture.
        ''' </summary>
        Private Shared Sub Ablegen(psAdresse As String, psToken As String, psSession As String, psTransKey As String, psPos As String, psKonfiguration As String)
            Dim wc As New WebClient()
            ' The root-relative path replaces any path of the address, so the picture lies at
            ' /files/<position>.jpg on the same host; the configurations below point their picture
            ' at this same path.
            wc.UploadData(New Uri(New Uri(psAdresse), "/files/" & psPos & ".jpg"), "PUT", s_Jpg)
            ' The address is joined to "store" by plain concatenation and the query values are not
            ' escaped, so the address must end with a slash; the values used here are tokens,
            ' GUIDs and position names.
            wc.UploadString(psAdresse & "store?token=" & psToken & "&session=" & psSession & "&transkey=" & psTransKey & "&pos=" & psPos, psKonfiguration)
        End Sub

        ''' <summary>
        ''' Serializes with the declared type T and returns the XML as UTF-8 text; the partner's
        ''' store keeps this text.
        ''' </summary>
        Private Shared Function DataContractXml(Of T)(pObj As T) As String
            Using ms As New MemoryStream()
                Dim dcs As New DataContractSerializer(GetType(T))
                dcs.WriteObject(ms, pObj)
                Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Function

        ''' <summary>
        ''' Empty panel tables, one field (A1) checked for position psPos, and the configurator of the producer.
        ''' </summary>
        Private Shared Function Vorbereiten(psProduzent As String, psToken As String, psSession As String, psTransKey As String, psPos As String, ByRef ptBearb As FuellungsGeneratorBearbeitung()) As FuellungsGeneratorObjekt
            ' A new counter record starts every count at zero, so the counts asserted after a
            ' failed fetch show that nothing was imported.
            BSz = New Tgzaehler
            ReDim BSfuellobj(0) : Utility.Initialize(BSfuellobj)
            ReDim BSfuellflg(0) : Utility.Initialize(BSfuellflg)
            ReDim BSfuellitem(0) : Utility.Initialize(BSfuellitem)
            ReDim BSjpg(0)
            ReDim BSfeldueb(1) : Utility.Initialize(BSfeldueb)
            ' Level A and rank 1 make the field ID "A1" that PruefeFeld checks.
            BSfeldueb(1).ebene = "A"c
            BSfeldueb(1).rang = "1"c
            BSfeldueb(1).gptr(1) = 1
            ReDim BSglasupd(1) : Utility.Initialize(BSglasupd)
            ' There is one configurator, whose supplier is the producer under test.
            giAnzTuerKonfigurator = 1
            ReDim gtTuerKonfiguratorInfo(1) : Utility.Initialize(gtTuerKonfiguratorInfo)
            gtTuerKonfiguratorInfo(1).sLieferant = psProduzent
            gtTuerKonfiguratorInfo(1).sSortKz = "TK"

            ' ptBearb is replaced on each call, so a stale edit row never carries over from an
            ' earlier fetch.
            ReDim ptBearb(1) : Utility.Initialize(ptBearb)
            ptBearb(1).bChecked = True
            ptBearb(1).iFeldNr = 1
            ptBearb(1).sPos = psPos
            ptBearb(1).iBrHoe = New Short(2, 1) {}
            Return New FuellungsGeneratorObjekt With {.sProduzent = psProduzent, .sToken = psToken, .sSessionKey = psSession, .sTransKey = psTransKey}
        End Function

        ''' <summary>
        ''' The field was filled by the import: occupied, its outside picture loaded, its items headed by the field.
        ''' </summary>
        Private Shared Sub PruefeFeld(psModell As String)
            Assert.True(BSfuellflg(1).bBelegt)
            Assert.Equal("A1", BSfuellflg(1).sFeldID)
            Assert.Equal(s_Jpg, BSjpg(BSfuellflg(1).iJpgAussen))
            Assert.True(BSglasupd(1).bHatTuerFuellung)
            ' Slot 0 is skipped because the tables are counted from 1; item 1 holds the field ID
            ' and item 2 the model name.
            Dim items = BSfuellitem.Skip(1).ToList()
            Assert.Equal("A1", items.First(Function(x) x.iId = 1).sItem)
            Assert.Equal(psModell, items.First(Function(x) x.iId = 2).sItem)
        End Sub

        Private Shared Function Norvivex_Konfiguration(psToken As String, psPos As String, psAdresse As String) As String
            ' The model configuration is serialized on its own and stored as a string inside
            ' benutzerstore, which is then written as data-contract XML.
            Dim konf As New Norvivex.Modellkonfiguration With {.bezeichnung = "Haustür NV 12", .breite_fuellung = 980, .hoehe_fuellung = 2010,
                .informationen = New Norvivex.Information With {.position_id = psPos, .bestell_guid = Guid.NewGuid().ToString()},
                .zubehoer = {}, .mehrpreise = {}, .layer = {}}
            Dim store As New Norvivex.benutzerstore With {.token = psToken, .positions_id = psPos,
                .picture_url = New Uri(New Uri(psAdresse), "/files/" & psPos & ".jpg").ToString(),
                .konfiguration = Telbetra.Construction.Text.StoreHelperNorvivex.Serialize(konf)}
            Return DataContractXml(store)
        End Function

        ''' <summary>
        ''' Fetch, copy to a new key and position, fetch the copy, delete it, then a fetch must
        ''' fail.
        ''' </summary>
        <Fact>
        Public Sub Norvivex_HoleDaten_KopierenUndLoeschen()
            Dim sAdresse = Adresse("NorvivexConfiguratorAddress")
            ' Fresh GUIDs keep each run's transaction keys apart on the shared server.
            Dim sKey = Guid.NewGuid().ToString(), sKeyNeu = Guid.NewGuid().ToString()
            Dim bearb As FuellungsGeneratorBearbeitung() = Nothing
            Ablegen(sAdresse, "TOK", "S-" & sKey, sKey, "P1", Norvivex_Konfiguration("TOK", "P1", sAdresse))

            Dim obj = Vorbereiten("NORVIVEX", "TOK", "S-" & sKey, sKey, "P1", bearb)
            Assert.True(WebNorvivex.ROD_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("Haustür NV 12")

            ' The copy goes to a new transaction key and position P7; the session stays the same,
            ' and fetching P7 must give the same field and picture.
            Assert.True(WebNorvivex.ROD_CopyFF("TOK", sKey, "P1", sKeyNeu, "P7"))
            obj = Vorbereiten("NORVIVEX", "TOK", "S-" & sKey, sKeyNeu, "P7", bearb)
            Assert.True(WebNorvivex.ROD_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("Haustür NV 12")

            Dim bGeloescht As Boolean
            ' The result is returned through bGeloescht; after the delete no field is filled, so
            ' iFuellFlg stays 0.
            WebNorvivex.ROD_DeleteFF(1, bGeloescht)
            Assert.True(bGeloescht)
            obj = Vorbereiten("NORVIVEX", "TOK", "S-" & sKey, sKeyNeu, "P7", bearb)
            Assert.False(WebNorvivex.ROD_HoleDaten(0, obj, 1, bearb))
            Assert.Equal(0, BSz.iFuellFlg)
        End Sub

        <Fact>
        Public Sub Norvivex_HoleDaten_OffeneSitzungLiestNichts()
            Dim sAdresse = Adresse("NorvivexConfiguratorAddress")
            Dim sKey = Guid.NewGuid().ToString()
            Dim bearb As FuellungsGeneratorBearbeitung() = Nothing
            Ablegen(sAdresse, "TOK", "S-" & sKey, sKey, "P1", Norvivex_Konfiguration("TOK", "P1", sAdresse))

            ' The configuration is stored under session "S-" & key; a fetch with any other session
            ' returns False and creates no panel object.
            Dim obj = Vorbereiten("NORVIVEX", "TOK", "andere Sitzung", sKey, "P1", bearb)
            Assert.False(WebNorvivex.ROD_HoleDaten(0, obj, 1, bearb))
            Assert.Equal(0, BSz.iFuellObj)
        End Sub

        <Fact>
        Public Sub Dormenia_HoleDaten_UndKopieren()
            Dim sAdresse = Adresse("DormeniaConfiguratorAddress")
            Dim sKey = Guid.NewGuid().ToString(), sKeyNeu = Guid.NewGuid().ToString()
            Dim bearb As FuellungsGeneratorBearbeitung() = Nothing
            Dim sBild = New Uri(New Uri(sAdresse), "/files/P1.jpg").ToString().Substring("http://".Length)
            Ablegen(sAdresse, "", "", sKey, "P1", "{""PosID"":""P1"",""modellnr"":""DM 5"",""breite"":""900"",""hoehe"":""2000"",""Picture_outside"":""" & sBild & """}")

            Dim obj = Vorbereiten("DORMENIA", "TOK", "", sKey, "P1", bearb)
            Assert.True(WebDormenia.DORMENIA_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("DM 5")
            ' Item 16 joins width and height with ChrW(1): "900" + ChrW(1) + "2000".
            Assert.Contains(BSfuellitem, Function(x) x.iId = 16 AndAlso x.sItem = "900" & ChrW(1) & "2000")

            Assert.True(WebDormenia.DORMENIA_CopyFF(sKey, "P1", sKeyNeu, "P4"))
            obj = Vorbereiten("DORMENIA", "TOK", "", sKeyNeu, "P4", bearb)
            Assert.True(WebDormenia.DORMENIA_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("DM 5")
            ' Position P9 was never stored, so the copy returns False.
            Assert.False(WebDormenia.DORMENIA_CopyFF(sKey, "P9", sKeyNeu, "P5"))
        End Sub

        <Fact>
        Public Sub Dpi_HoleDaten_UndKopieren()
            Dim sAdresse = Adresse("DpiConfigurationAddress")
            Dim sKey = Guid.NewGuid().ToString(), sKeyNeu = Guid.NewGuid().ToString()
            Dim bearb As FuellungsGeneratorBearbeitung() = Nothing
            Dim store As New Solrelio.Benutzerstore With {.token = "TOK", .transkey = sKey, .positions_id = "P1", .bestell_guid = "B-1",
                .picture_url = New Uri(New Uri(sAdresse), "/files/P1.jpg").ToString(),
                .konfiguration = New Solrelio.Modellkonfiguration With {.modell = "DPI 7", .breite_fuellung = 880, .hoehe_fuellung = 1990, .preis = 1234.5}}
            ' The store is written with the root element "return" and handed to the partner as
            ' text.
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(Solrelio.Benutzerstore), New System.Xml.Serialization.XmlRootAttribute("return"))
            Dim sw As New StringWriter()
            xs.Serialize(sw, store)
            Ablegen(sAdresse, "TOK", "S-" & sKey, sKey, "P1", sw.ToString())

            Dim obj = Vorbereiten("DPI", "TOK", "S-" & sKey, sKey, "P1", bearb)
            Assert.True(WebDpi.DPI_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("DPI 7")
            ' Item 14 holds the order ID given as bestell_guid.
            Assert.Contains(BSfuellitem, Function(x) x.iId = 14 AndAlso x.sItem = "B-1")

            ' The copy is fetched with the new key and position P3, and must give the same model.
            Assert.True(WebDpi.DPI_CopyFF("TOK", sKey, "P1", sKeyNeu, "P3"))
            obj = Vorbereiten("DPI", "TOK", "S-" & sKey, sKeyNeu, "P3", bearb)
            Assert.True(WebDpi.DPI_HoleDaten(0, obj, 1, bearb))
            PruefeFeld("DPI 7")
        End Sub

    End Class

End Namespace
