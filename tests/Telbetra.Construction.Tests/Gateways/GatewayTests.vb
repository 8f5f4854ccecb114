Imports System.IO
Imports System.Windows.Forms
Imports Telbetra.Construction
Imports Telbetra.Construction.Gateways.StdAluPlus.Global
Imports Telbetra.Construction.Services
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Exchange
Imports Telbetra.Framework.Interop.Krl32.DataTypes
Imports Xunit

Namespace Gateways

    ''' <summary>
    ''' Die Gateways und Serviceserver gegen den Anwendungsserver (stubs/AppServer, von .ci/run auf
    ''' 127.0.0.1 gestartet): je ein Aufruf über die Services/Outgoing-Klasse bringt den verlangten
    ''' Stammdatensatz; ein unbekannter Schlüssel kommt so zurück, wie der Aufrufer ihn erwartet.
    ''' </summary>
    Public Class GatewayTests

        ''' <summary>
        ''' xUnit builds a new instance for every Fact, so this runs before each test. The Current
        ''' check creates the application proxy only once, and later instances reuse it.
        ''' </summary>
        Public Sub New()
            ' Wie der Start: Anwendung anlegen und das Elternfenster der Dialoge setzen.
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
            ' This runs on every test instance and replaces the previous NativeWindow with a fresh
            ' one.
            SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle = New NativeWindow()
        End Sub

        <Fact>
        Public Sub Business_ArtikelUeberId()
            ' Known id 7 yields its key. The unknown id 9 surfaces as an ExchangeException, not as
            ' Nothing, so callers of this service have to catch it.
            Assert.Equal("PT-KUNSTSTOFF", GetBasicArticleByIdService.Execute(New Id(7)).Key)
            Assert.Throws(Of ExchangeException)(Function() GetBasicArticleByIdService.Execute(New Id(9)))
        End Sub

        <Fact>
        Public Sub Technic2D_FliegengitterSystem()
            ' The system is looked up by unit kind plus system key. As with the article service,
            ' an unknown key ("FG-XX") throws instead of returning an empty object.
            Dim oSystem = GetAdditionalUnitSystemService.Execute(AdditionalUnit.FlyScreen, "FG-ALU")
            Assert.Equal("Fliegengitter Alu-Rahmen", oSystem.Description1)
            Assert.True(oSystem.HatchingList)
            Assert.Throws(Of ExchangeException)(Function() GetAdditionalUnitSystemService.Execute(AdditionalUnit.FlyScreen, "FG-XX"))
        End Sub

        <Fact>
        Public Sub Technic3D_Skizze()
            ' Die Skizzen des CAD-Moduls sind Platzhalter: jeder verlangte Schlüssel kommt mit einem Bild zurück.
            Dim voSkizzen = GetSketchService.Execute("P", "D", New List(Of String) From {"P1", "FG-SP"}).GetSketches()
            ' Assert.Equal compares the arrays element by element, so the sketches must come back
            ' in the order the keys were requested.
            Assert.Equal({"P1", "FG-SP"}, voSkizzen.Select(Function(s) s.Key).ToArray())
            ' Only the first byte of the second sketch ("FG-SP") is checked, not the whole image.
            Assert.Equal(CByte(&H89), voSkizzen(1).GetData()(0))
        End Sub

        <Fact>
        Public Sub Std2D_KantelZeitstempel()
            ' The timestamp is compared as a plain string, so any change in its formatting fails
            ' here.
            Assert.Equal("20261201080000", Std2DGetKantelDateTimeService.Execute().DatumZeit)
        End Sub

        <Fact>
        Public Sub StdGlas_SystemSprosse()
            Dim oSprosse = StdGlasGetSystemSprosseDataService.Execute("WS26")
            ' SprosseValid is nullable. GetValueOrDefault turns a missing value into False, which
            ' is also how the unknown "WS99" below reports itself instead of throwing.
            Assert.True(oSprosse.SprosseValid.GetValueOrDefault())
            Assert.Equal(26.0, oSprosse.SystemSprosse.SystemSprosseBreite.GetValueOrDefault())
            Assert.False(StdGlasGetSystemSprosseDataService.Execute("WS99").SprosseValid.GetValueOrDefault())
        End Sub

        <Fact>
        Public Sub StdRollladen_Kastensystem()
            Dim oSystem = StdRollladenKastensystemService.Execute("ROLL-A", "KS1").Kastensystem
            ' Exist is a nullable number: 1 for a found box system and 0 for the unknown "KS9".
            ' Kasten and Panzerhoehen lists are indexed from 0.
            Assert.Equal(1, oSystem.Exist.GetValueOrDefault())
            Assert.Equal(165.0, oSystem.GetKasten()(0).Kastenhoehe.GetValueOrDefault())
            Assert.Equal(1900.0, oSystem.GetKasten()(0).GetPanzerhoehen()(0).MaxPanzerhoehe.GetValueOrDefault())
            Assert.Equal(0, StdRollladenKastensystemService.Execute("ROLL-A", "KS9").Kastensystem.Exist.GetValueOrDefault())
        End Sub

        <Fact>
        Public Sub StdAluPlus_Bearbeitungssysteme()
            ' This is module-level state. It stays set after this test, because the collection
            ' runs serially and nothing resets it.
            CSaftmerk.sProfGrpK = "AP1"
            ' Results come back in input order. The unknown "BSX" is reported through Exist =
            ' False rather than an exception.
            Dim voSysteme = StdAluPlusGetBearbSystemeService.Execute({New AluBearbeitungsSystemIn("BS1"), New AluBearbeitungsSystemIn("BSX")}).GetBearbSysteme()
            Assert.True(voSysteme(0).Exist)
            Assert.Equal("M-EW", voSysteme(0).GetFilter()(0).Makro.Kurzbez)
            Assert.False(voSysteme(1).Exist)
        End Sub

        <Fact>
        Public Sub Serviceserver_KkoUndMmo()
            Dim iFehler As Short
            Dim sAusgabe As String = String.Empty
            ' This global switches the KKI/KKO call to pass request and answer as strings. It is
            ' not reset afterwards.
            gbKkiKkoServiceWithoutFiles = True
            erf000.AufrufService(5S, "stdkunst32", "konstruktion", String.Empty, Kki("DI7"), sAusgabe, iFehler)
            Assert.Equal(0S, iFehler)
            Assert.Contains("<Bez>Mitteldichtung 7 mm</Bez>", sAusgabe)
            ' sAusgabe still holds the previous answer. The Empty assertion therefore shows that
            ' an unknown gasket overwrites it with an empty string; iFehler is not checked for
            ' this case.
            erf000.AufrufService(5S, "stdkunst32", "konstruktion", String.Empty, Kki("DI9"), sAusgabe, iFehler)
            Assert.Equal(String.Empty, sAusgabe)

            ' matpreis32 arbeitet immer über Dateien (MMI hinein, MMO heraus).
            Dim sMmi As String = Path.GetTempFileName()
            Dim sMmo As String = Path.GetTempFileName()
            File.WriteAllText(sMmi, "<ServiceNr>2</ServiceNr>" & vbCrLf & "<MatPrListe>1</MatPrListe>" & vbCrLf & "<Sprache>D</Sprache>" & vbCrLf)
            ' Here the fifth and sixth arguments are file paths: the request file is read and the
            ' answer is written into sMmo.
            erf000.AufrufService(7S, "matpreis32", "konstruktion", String.Empty, sMmi, sMmo, iFehler)
            Assert.Equal(0S, iFehler)
            Assert.Contains("<Bez>Kiefer</Bez>", File.ReadAllText(sMmo))
        End Sub

        ''' <summary>
        ''' Builds a service-13 request for profile group K1 with a single search value. Every tag
        ''' line ends in CRLF, the same layout the file-based MMI request uses.
        ''' </summary>
        Private Shared Function Kki(ByVal psDichtung As String) As String
            Return "<ServiceNr>13</ServiceNr>" & vbCrLf & "<Profilgruppe>K1</Profilgruppe>" & vbCrLf &
                "<SuchwerteListe>" & vbCrLf & "<Suchwert>" & psDichtung & "</Suchwert>" & vbCrLf & "</SuchwerteListe>" & vbCrLf
        End Function

    End Class
End Namespace
