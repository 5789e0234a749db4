Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json

''' <summary>The collector link, receiving, clearing, the window and the tray against the collector stand-in.</summary>
<TestFixture>
Public Class TestyKolektora
    Inherits TestyOknaZKolektorem

    ''' <summary>
    ''' Path of the documents JSON in the test output folder; tests that connect with it expect five
    ''' documents on the collector (the count label shows 5 and Dokumenty.Count is 5).
    ''' </summary>
    Private ReadOnly PlikDokumentow As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "dokumenty.json")

    ''' <summary>
    ''' Every test in this fixture starts configured. The other fixture calls Konfiguruj only in the
    ''' tests that need it, so it can also check an unconfigured start.
    ''' </summary>
    <SetUp>
    Public Sub Start()
        Przygotuj()
        Konfiguruj()
    End Sub

    ''' <summary>
    ''' Reads a written document file whole, so comparisons cover exact content, including the
    ''' trailing vbCrLf on each line.
    ''' </summary>
    Private Function Plik(Nazwa As String) As String
        Return File.ReadAllText(Path.Combine(KatalogDokumentow, Nazwa))
    End Function

    <Test>
    Public Sub ConnectedCollectorIsShownUntilItLeavesOrIsDisconnected()
        Okno = UruchomOkno()
        ' Hides the window before the collector connects, so the check on "Ukryj okno" below
        ' proves that connecting shows it again.
        Okno.MenuPokazUkryjOkno.PerformClick()
        Kol = PolaczKolektor(Okno, PlikDokumentow)
        ' "(brak)" is the label for a product database with no date; 0 products and 5 documents
        ' come from the documents file.
        Assert.That({Okno.LblNazwaKolektora.Text, Okno.LblWersjaProgramu.Text, Okno.LblDataBazyDanychKolekt.Text, Okno.LblIleTowarow.Text, Okno.LblIleDokumentow.Text},
                    [Is].EqualTo({"Kolektor", Kolektor.WersjaAplikacji, "(brak)", "0", "5"}))
        Assert.That(Okno.PanelPrzyciski.Enabled And Okno.ButRozlaczKolektor.Visible, [Is].True)
        Assert.That(Okno.MenuPokazUkryjOkno.Text, [Is].EqualTo("Ukryj okno"), "the hidden window is shown")

        ' When the collector side stops, the window treats it as leaving: every collector label
        ' goes back to "---" and the buttons are disabled.
        Kol.Zatrzymaj()
        Assert.That(Czekaj(Function() Okno.LblNumerSeryjny.Text = "---" AndAlso Not Okno.PanelPrzyciski.Enabled), [Is].True)
        Assert.That({Okno.LblNazwaKolektora.Text, Okno.LblDataBazyDanychKolekt.Text, Okno.LblIleTowarow.Text, Okno.LblIleDokumentow.Text}, [Is].All.EqualTo("---"))
        Assert.That(JestPodlaczonyKolektor, [Is].False)

        ' Connects again without a documents file. After the disconnect button is pressed, the
        ' collector is expected to come back with the same serial number, so disconnecting does
        ' not stop the listener.
        Kol = PolaczKolektor(Okno)
        Okno.ButRozlaczKolektor.PerformClick()
        Assert.That(Czekaj(Function() Okno.LblNumerSeryjny.Text = "---" AndAlso Not Okno.PanelWew.Enabled), [Is].True)
        Assert.That(Czekaj(Function() Okno.LblNumerSeryjny.Text = Kol.NumerSeryjny), [Is].True, "the collector connects again")
    End Sub

    <Test>
    Public Sub StatusRereadsTheCollector()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        ' Changes the documents and the date behind the window's back; the labels only show the
        ' new values after ButStatus asks the collector again.
        Kol.Dokumenty = New Kolektor(PlikDokumentow).Dokumenty
        Kol.DataBazy = "2025-03-01 12:00:00"
        Okno.ButStatus.PerformClick()
        Assert.That(Okno.LblIleDokumentow.Text, [Is].EqualTo("5"))
        Assert.That(Okno.LblDataBazyDanychKolekt.Text, [Is].EqualTo("2025-03-01 12:00:00"))
    End Sub

    <Test>
    Public Sub ReceivedDocumentsBecomeFilesAndAreDeletedOnTheCollector()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno, PlikDokumentow)
        Okno.ButOdbierz.PerformClick()
        Assert.That(Komunikat("Odczyt zakończony powodzeniem"), [Is].True)
        ' One file per document. The name is built from type, number, supplier name and tax
        ' number; a second inventory with the same name gets " - kopia 1"; a print document is
        ' always Wydruk.txt.
        Assert.That(Directory.GetFiles(KatalogDokumentow).Select(Function(p) Path.GetFileName(p)), [Is].EquivalentTo({
            "Doc_PZ FV-714-02-2025 (Dostawca Testowy, 5210000000).txt", "Doc_Inw. Sklep 1.txt", "Doc_Inw. Sklep 1 - kopia 1.txt",
            "Wydruk.txt", "Doc_Przecena Marzec - 7.txt"}))
        ' Each item becomes one CRLF-ended line. A missing price leaves Cena{} empty, and 10.5 is
        ' written with a point.
        Assert.That(Plik("Doc_PZ FV-714-02-2025 (Dostawca Testowy, 5210000000).txt"),
                    [Is].EqualTo("Linia:Kod{5900541001069}Ilosc{6}Cena{4.99}" & vbCrLf & "Linia:Kod{5901588017457}Ilosc{10.5}Cena{}" & vbCrLf))
        ' Inventory lines carry no Cena field.
        Assert.That(Plik("Doc_Inw. Sklep 1 - kopia 1.txt"), [Is].EqualTo("Linia:Kod{5900012000232}Ilosc{3}" & vbCrLf))
        ' A print document with no items still gives a file, but an empty one.
        Assert.That(Plik("Wydruk.txt"), [Is].Empty)
        ' A successful receive deletes the documents on the collector and refreshes the count to
        ' 0.
        Assert.That(Kol.Dokumenty, [Is].Empty)
        Assert.That(Okno.LblIleDokumentow.Text, [Is].EqualTo("0"))

        ' Clears the recorded messages so the next Komunikat check sees only what the second,
        ' empty receive reported.
        Komunikaty.Clear()
        Okno.ButOdbierz.PerformClick()
        Assert.That(Komunikat("Brak dokumentów do odczytu w pamięci kolektora."), [Is].True)

        ' Reads of 513 bytes: one of them ends inside a two-byte letter of the code.
        Dim Kod As String = StrDup(600, "Ż")
        ' The code is 600 two-byte letters (1200 bytes). The file must hold it intact, and the
        ' Inwentaryzacja type with the name Łódź gives "Doc_Inw. Łódź.txt".
        Kol.Dokumenty = New List(Of JsonElement) From {JsonDocument.Parse("{""DocType"":""Inwentaryzacja"",""DocName"":""Łódź"",""Items"":[{""Code"":""" & Kod & """,""Quantity"":1}]}").RootElement}
        Okno.ButOdbierz.PerformClick()
        Assert.That(Plik("Doc_Inw. Łódź.txt"), [Is].EqualTo("Linia:Kod{" & Kod & "}Ilosc{1}" & vbCrLf))
    End Sub

    <Test>
    Public Sub DocumentsThatCantBeSavedStayOnTheCollector()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        ' A name too long for a file name.
        Kol.Dokumenty = New List(Of JsonElement) From {JsonDocument.Parse("{""DocType"":""Własny"",""DocName"":""" & StrDup(300, "x") & """,""Items"":[]}").RootElement}
        ' A 300-character name cannot become a file. The receive reports an error and deletes
        ' nothing, so the single document stays.
        Okno.ButOdbierz.PerformClick()
        Assert.That(Komunikat("W odczytanych danych występują błędy. Proszę ponowić odczyt."), [Is].True)
        Assert.That(Kol.Dokumenty.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ReceivingAsksBeforeDeletingWhenSoSet()
        ' With "Kasuj bez pytania" set to "Nie", receiving asks before deleting. Answering No
        ' keeps all five documents on the collector, but the five files are still written.
        Ustaw("Kasuj bez pytania", "Nie")
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno, PlikDokumentow)
        OdpowiedzNaPytanie = DialogResult.No
        Okno.ButOdbierz.PerformClick()
        Assert.That(Komunikat("Czy usunąć te dane z pamięci kolektora?"), [Is].True)
        Assert.That(Kol.Dokumenty.Count, [Is].EqualTo(5))
        Assert.That(Directory.GetFiles(KatalogDokumentow).Length, [Is].EqualTo(5))
    End Sub

    <Test>
    Public Sub DocumentFileNamesFollowTheDocumentType()
        Okno = UruchomOkno()
        ' The documents folder is created here because PrzetworzOdczyt is called directly, with no
        ' receive from a collector.
        Directory.CreateDirectory(KatalogDokumentow)
        Dim Dokumenty As EtDrukDocuments = JsonSerializer.Deserialize(Of EtDrukDocuments)(
            "{""Documents"":[{""DocType"":""Inwent."",""Items"":[{""Code"":""1"",""Quantity"":2}]}," &
            "{""DocType"":""WZ/FA"",""DocNumber"":""12/2025"",""CustomerNIP"":""5210000000"",""Items"":[]}," &
            "{""DocType"":""Własny"",""DocName"":""Regał 3: półka?"",""Items"":[]}," &
            "{""DocType"":""Wydruk"",""Items"":[{""Code"":""2"",""Quantity"":1,""Price"":2.5}]}," &
            "{""DocType"":""Zwrot"",""CustomerName"":""Klient"",""Items"":[]}]}", JsonOptions)
        ' PrzetworzOdczyt returns True when it wrote documents and False for an empty set (checked
        ' at the end).
        Assert.That(Okno.PrzetworzOdczyt(Dokumenty), [Is].True)
        ' "Inwent." without a name gives "(bez nazwy)". Slashes in the type and number become
        ' hyphens, a colon becomes a semicolon and "?" becomes "_". Zwrot with a customer but no
        ' number leaves two spaces before the parenthesis.
        Assert.That(Directory.GetFiles(KatalogDokumentow).Select(Function(p) Path.GetFileName(p)), [Is].EquivalentTo({
            "Doc_Inw. (bez nazwy).txt", "Doc_WZ-FA 12-2025 (5210000000).txt", "Doc_Regał 3; półka_.txt", "Wydruk.txt", "Doc_Zwrot  (Klient).txt"}))
        Assert.That(Plik("Wydruk.txt"), [Is].EqualTo("Linia:Kod{2}Ilosc{1}Cena{2.5}" & vbCrLf))
        ' Direct processing shows no message.
        Assert.That(Komunikaty, [Is].Empty)
        Assert.That(Okno.PrzetworzOdczyt(New EtDrukDocuments), [Is].False)
    End Sub

    <Test>
    Public Sub NumAWritesQuantitiesWithoutGroupSeparators()
        ' NumA writes 1234.5 with a point and no group separator. A width of 6 left-aligns "1250"
        ' and pads it with two spaces.
        Assert.That({NumA(1234.5D), NumA(1250D, 6)}, [Is].EqualTo({"1234.5", "1250  "}))
    End Sub

    <Test>
    Public Sub OdbierzDaneTCPEndsAtTheFirstBraceAndDropsTextBeforeTheObject()
        ' Port 0 lets the system pick a free port; it is read back from LocalEndpoint to connect.
        Dim Serwer As New TcpListener(IPAddress.Loopback, 0)
        Serwer.Start()
        Try
            Using Nadawca As New TcpClient("127.0.0.1", CType(Serwer.LocalEndpoint, IPEndPoint).Port), Odbiorca As TcpClient = Serwer.AcceptTcpClient()
                ' OdbierzDaneTCP reads from the shared StrumienTCP, so it is pointed at the
                ' accepted side here and cleared before the clients are disposed.
                StrumienTCP = Odbiorca.GetStream()
                ' DaneWe(512) holds 513 bytes per read. Bufor collects text across calls, Koniec
                ' says a whole message arrived and Licz counts reads.
                Dim DaneWe(512) As Byte, Bufor As String = "", Koniec As Boolean = False, Licz As Integer = 0
                ' After each write, waits through Czekaj (limit 2) until the receiving stream
                ' reports data, so the next read finds the bytes just sent.
                Dim Wyslij = Sub(Bajty As Byte())
                                 Nadawca.GetStream().Write(Bajty, 0, Bajty.Length)
                                 Czekaj(Function() StrumienTCP.DataAvailable, 2)
                             End Sub
                ' Text before the JSON object ("NOOP") must be dropped from the result.
                Dim Wiadomosc As Byte() = Encoding.UTF8.GetBytes("NOOP{""Response"":""Status"",""Data"":{""SerialNumber"":""Ż1""}}")
                ' The first read ends between the two bytes of "Ż".
                Dim Podzial As Integer = Array.IndexOf(Wiadomosc, CByte(&HC5)) + 1
                Wyslij(Wiadomosc.Take(Podzial).ToArray())
                ' Set above zero so the check after the read shows that a read which received data
                ' resets it to 0.
                LiczTCPNoop = 3
                OdbierzDaneTCP(DaneWe, Bufor, Koniec, Licz)
                ' After the first half the message is incomplete: not finished, one read counted.
                Assert.That(Koniec, [Is].False)
                Assert.That(Licz, [Is].EqualTo(1))
                Assert.That(LiczTCPNoop, [Is].EqualTo(0))
                Wyslij(Wiadomosc.Skip(Podzial).ToArray())
                OdbierzDaneTCP(DaneWe, Bufor, Koniec, Licz)
                Assert.That(Koniec, [Is].True)
                ' The second read finishes the message. Bufor holds only the object, with the
                ' split letter decoded whole.
                Assert.That(Bufor, [Is].EqualTo("{""Response"":""Status"",""Data"":{""SerialNumber"":""Ż1""}}"))
                StrumienTCP = Nothing
            End Using
        Finally
            ' Stops the listener even when an assertion fails.
            Serwer.Stop()
        End Try
    End Sub

    <Test>
    Public Sub ClearProductsAsksAndClearsTheProductsAndTheirDate()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        ' Products are keyed by code; one product makes the question report "Liczba towarów: 1".
        Kol.Towary("1") = JsonDocument.Parse("{""code"":""1"",""name"":""A""}").RootElement
        Kol.DataBazy = "2025-03-01 12:00:00"
        ' Answering No leaves the product. Answering Yes empties the products, resets the date to
        ' "(brak)" and updates both labels.
        OdpowiedzNaPytanie = DialogResult.No
        Okno.ButKasujBaze.PerformClick()
        Assert.That(Komunikat("Czy na pewno chcesz skasować bazę danych towarów") And Komunikat("Liczba towarów: 1"), [Is].True)
        Assert.That(Kol.Towary.Count, [Is].EqualTo(1))
        OdpowiedzNaPytanie = DialogResult.Yes
        Okno.ButKasujBaze.PerformClick()
        Assert.That(Kol.Towary, [Is].Empty)
        Assert.That(Kol.DataBazy, [Is].EqualTo("(brak)"))
        Assert.That({Okno.LblIleTowarow.Text, Okno.LblDataBazyDanychKolekt.Text}, [Is].EqualTo({"0", "(brak)"}))
    End Sub

    <Test>
    Public Sub ClearDocumentsAsksAndClearsTheDocuments()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno, PlikDokumentow)
        ' Same pattern for documents: No keeps all five, Yes empties them, reports success and
        ' sets the label to 0.
        OdpowiedzNaPytanie = DialogResult.No
        Okno.ButKasujDokumenty.PerformClick()
        Assert.That(Komunikat("Liczba dokumentów: 5"), [Is].True)
        Assert.That(Kol.Dokumenty.Count, [Is].EqualTo(5))
        OdpowiedzNaPytanie = DialogResult.Yes
        Okno.ButKasujDokumenty.PerformClick()
        Assert.That(Kol.Dokumenty, [Is].Empty)
        Assert.That(Komunikat("Kasowanie zakończone powodzeniem"), [Is].True)
        Assert.That(Okno.LblIleDokumentow.Text, [Is].EqualTo("0"))
    End Sub

    <Test>
    Public Sub ClosingHidesTheWindowAndClosingTheApplicationStopsTheListener()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        ' Closing the window only hides it: it stays undisposed and leaves the taskbar, and the
        ' menu item offers to show it again.
        Okno.Close()
        Assert.That(Okno.IsDisposed Or Okno.ShowInTaskbar, [Is].False)
        Assert.That(Okno.MenuPokazUkryjOkno.Text, [Is].EqualTo("Pokaż okno"))
        Okno.MenuPokazUkryjOkno.PerformClick()
        Assert.That(Okno.ShowInTaskbar, [Is].True)
        Assert.That(Okno.MenuPokazUkryjOkno.Text, [Is].EqualTo("Ukryj okno"))

        ' Refusing the close question leaves the window alive and ZamknijAplikacje False.
        OdpowiedzNaPytanie = DialogResult.No
        Okno.MenuZamknijAplikacje.PerformClick()
        Assert.That(Komunikat("Czy na pewno chcesz zamknąć program?"), [Is].True)
        Assert.That(Okno.IsDisposed Or ZamknijAplikacje, [Is].False)
        OdpowiedzNaPytanie = DialogResult.Yes
        ' Confirming disposes the window and hides the tray icon. The listener drops the collector
        ' and stops, so a connection to PortTestowy is refused with SocketException.
        Okno.MenuZamknijAplikacje.PerformClick()
        Assert.That(Okno.IsDisposed, [Is].True)
        Assert.That(Okno.IkonaTray.Visible, [Is].False, "the tray icon went with the window")
        Assert.That(Czekaj(Function() Not JestPodlaczonyKolektor AndAlso DaneKolektora Is Nothing), [Is].True, "the listener thread let the collector go")
        Assert.That(Sub() Call New TcpClient("127.0.0.1", PortTestowy).Close(), Throws.InstanceOf(Of SocketException))
    End Sub

    <Test>
    Public Sub WindowStartsHiddenWhenSetKeepsItsPlaceAndSlidesTheExtraButtons()
        ' With "Uruchom zminimalizowane" set to "Tak", the window starts out of the taskbar and
        ' the menu offers to show it.
        Ustaw("Uruchom zminimalizowane", "Tak")
        Okno = UruchomOkno()
        Assert.That(Okno.MenuPokazUkryjOkno.Text, [Is].EqualTo("Pokaż okno"))
        Assert.That(Okno.ShowInTaskbar, [Is].False)
        ' NotifyIcon has no public way to raise a double-click, so its protected
        ' OnMouseDoubleClick is called through reflection. A left double-click shows the window.
        Dim Zdarzenie As Reflection.MethodInfo = GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Zdarzenie.Invoke(Okno.IkonaTray, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
        Assert.That(Okno.ShowInTaskbar, [Is].True)
        Assert.That(Okno.MenuPokazUkryjOkno.Text, [Is].EqualTo("Ukryj okno"))

        Kol = PolaczKolektor(Okno)
        ' The first click slides the panel left and shows ">"; the second click puts it back at
        ' exactly the starting Left.
        Dim Lewa As Integer = Okno.PanelWysuwany.Left
        Okno.ButWysun.PerformClick()
        Assert.That(Okno.ButWysun.Text, [Is].EqualTo(">"))
        Assert.That(Okno.PanelWysuwany.Left, [Is].LessThan(Lewa))
        Okno.ButWysun.PerformClick()
        Assert.That(Okno.PanelWysuwany.Left, [Is].EqualTo(Lewa))

        ' The position set before hiding and shutting down is where the window opens after a
        ' restart with minimized start turned off.
        Okno.Left = 123
        Okno.Top = 77
        Okno.MenuPokazUkryjOkno.PerformClick()
        Zakoncz(Kol)
        Ustaw("Uruchom zminimalizowane", "Nie")
        Okno = UruchomOkno()
        Assert.That({Okno.Left, Okno.Top}, [Is].EqualTo({123, 77}))
    End Sub
End Class
