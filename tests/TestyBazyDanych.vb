Imports System.IO
Imports System.Text.Json

''' <summary>The query test, sending and synchronising against PostgreSQL through unixODBC.</summary>
<TestFixture>
Public Class TestyBazyDanych
    Inherits TestyOknaZKolektorem

    ''' <summary>
    ''' Codes of two products in produkty.sql. The tests change them in the table and then check the
    ''' fields the collector holds.
    ''' </summary>
    Private Const Mleko As String = "5900541001069"
    Private Const Chleb As String = "5901588017457"

    ''' <summary>
    ''' Every test starts from no settings, then the connection-string configuration, then
    ''' produkty.sql run against the database. The counts of 250 in the assertions depend on that
    ''' script.
    ''' </summary>
    <SetUp>
    Public Sub Start()
        Przygotuj()
        Konfiguruj()
        WczytajProdukty()
    End Sub

    ''' <summary>
    ''' Reads one field of the JSON object the program sent for a code. It throws if that code never
    ''' reached the collector.
    ''' </summary>
    Private Function Pole(Kod As String, Nazwa As String) As JsonElement
        Return Kol.Towary(Kod).GetProperty(Nazwa)
    End Function

    ''' <summary>
    ''' Returns the newest result window, or Nothing when the click opened none. Each failing query
    ''' relies on that Nothing, with only a message box to show for it.
    ''' </summary>
    Private Function Testuj(Konfig As FormKonfig) As FormWynikSQL
        Konfig.ButTest.PerformClick()
        Return Application.OpenForms.OfType(Of FormWynikSQL).LastOrDefault
    End Function

    ''' <summary>
    ''' Clearing first means Komunikat and Komunikaty.Last see only the message boxes of this one
    ''' click.
    ''' </summary>
    Private Sub Wyslij(Przycisk As Button)
        Komunikaty.Clear()
        Przycisk.PerformClick()
    End Sub

    ''' <summary>
    ''' The table has 250 rows and the grid holds the first 200. The query from Konfiguruj has every
    ''' required field and none of the seven optional ones, so the label names those seven and turns
    ''' orange rather than red. ButDod loads the other 50 in the same window, with no second result
    ''' window.
    ''' </summary>
    <Test>
    Public Sub QueryTestShowsTheFirst200RowsTheCountAndTheMissingOptionalFields()
        Dim Konfig As New FormKonfig
        Konfig.Show()
        Assert.That(Konfig.RadioConnectionString.Checked, [Is].True)
        Dim Wynik As FormWynikSQL = Testuj(Konfig)
        Assert.That(Wynik, [Is].Not.Null)
        Assert.That(Wynik.DataGridViewWynik.Rows.Count, [Is].EqualTo(200))
        Assert.That(Wynik.LabelWynik.Text, [Does].Contain("Liczba wszystkich pozycji: 250").And.Contain("a wyświetlonych jest tylko 200 pierwszych.").And.
                    Contain("opcjonalnych pól: Przelicznik, JednostkaPrzelicz, CKU, PLU, Symbol, Indeks, Id").And.Not.Contain("brakuje"))
        Assert.That(Wynik.LabelWynik.ForeColor, [Is].EqualTo(Color.DarkOrange))
        Wynik.ButDod.PerformClick()
        Assert.That(Wynik.DataGridViewWynik.Rows.Count, [Is].EqualTo(250))
        Assert.That(Wynik.LabelWynik.Text, [Does].Not.Contain("200 pierwszych"))
        Assert.That(Application.OpenForms.OfType(Of FormWynikSQL).Count, [Is].EqualTo(1))
    End Sub

    ''' <summary>
    ''' With only Kod and Stan selected, the two required fields left out are listed and the label
    ''' turns red.
    ''' </summary>
    <Test>
    Public Sub QueryTestNamesTheMissingRequiredFields()
        Dim Konfig As New FormKonfig
        Konfig.Show()
        Konfig.TextSQL.Text = "SELECT kod AS Kod, stan AS Stan FROM towary"
        Dim Wynik As FormWynikSQL = Testuj(Konfig)
        Assert.That(Wynik.LabelWynik.Text, [Does].Contain("ale brakuje obowiązkowych pól: CenaDet, Nazwa"))
        Assert.That(Wynik.LabelWynik.ForeColor, [Is].EqualTo(Color.Red))
    End Sub

    ''' <summary>
    ''' Three failures, each ending in a message and no result window: a query with no rows, a
    ''' column that does not exist, and an unknown ODBC name with trusted login.
    ''' </summary>
    <Test>
    Public Sub QueryTestReportsNoRowsAFaultyQueryAndAnUnknownTrustedName()
        Dim Konfig As New FormKonfig
        Konfig.Show()
        Konfig.TextSQL.Text = "SELECT kod AS Kod FROM towary WHERE kod = ''"
        Assert.That(Testuj(Konfig), [Is].Null)
        Assert.That(Komunikat("Zapytanie SQL poprawne, ale nie zwróciło danych"), [Is].True)
        Konfig.TextSQL.Text = "SELECT brak FROM towary"
        Assert.That(Testuj(Konfig), [Is].Null)
        Assert.That(Komunikat("Wystąpił błąd podczas połączenia z bazą danych"), [Is].True)
        Konfig.RadioODBCsys.Checked = True
        Konfig.RadioTrust.Checked = True
        Konfig.ComboName.Text = "nieznane"
        Assert.That(Testuj(Konfig), [Is].Null)
        Assert.That(Komunikat("Brak podanego ODBC"), [Is].True)
    End Sub

    ''' <summary>
    ''' The file named by ODBCINI is where unixODBC looks for user data sources. The connection then
    ''' works only if the user and password typed in the form are used, and it must raise no message
    ''' box.
    ''' </summary>
    <Test>
    Public Sub QueryTestReachesAnOdbcNameWithUserAndPassword()
        File.WriteAllText(Environment.GetEnvironmentVariable("ODBCINI"),
                          "[etdruk_test]" & vbLf & "Driver = PostgreSQL Unicode" & vbLf & "Servername = localhost" & vbLf & "Port = 5432" & vbLf & "Database = etdruk" & vbLf)
        Dim Konfig As New FormKonfig
        Konfig.Show()
        Konfig.RadioODBCuser.Checked = True
        Konfig.RadioAuth.Checked = True
        Konfig.ComboName.Text = "etdruk_test"
        Konfig.TextUser.Text = "etdruk"
        Konfig.TextPass.Text = HasloTestowe
        Dim Wynik As FormWynikSQL = Testuj(Konfig)
        Assert.That(Komunikaty, [Is].Empty)
        Assert.That(Wynik.LabelWynik.Text, [Does].Contain("Liczba wszystkich pozycji: 250"))
    End Sub

    ''' <summary>
    ''' At first the collector holds nothing, so all 250 products are added. It also gets a database
    ''' date in yyyy-MM-dd HH:mm:ss form. That date appears in the window and is the first line of
    ''' the copy file. After one selling price changes, only that product counts as updated.
    ''' </summary>
    <Test>
    Public Sub SendChangesSendsEverythingAtFirstThenOnlyWhatChanged()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikat("Liczba towarów dodanych: 250" & vbNewLine & "Liczba towarów zaktualizowanych: 0"), [Is].True, String.Join("|", Komunikaty))
        Assert.That(Kol.Towary.Count, [Is].EqualTo(250))
        Assert.That(Pole(Mleko, "name").GetString, [Is].EqualTo("Mleko 3,2% 1l"))
        Assert.That(Pole(Mleko, "selling_price").GetDecimal, [Is].EqualTo(3.49D))
        Assert.That(Pole(Mleko, "last_store_update").GetString, [Is].EqualTo("2025-02-27 08:00:00"))
        Assert.That(Kol.DataBazy, [Does].Match("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$"))
        Assert.That({Okno.LblDataBazyDanychKolekt.Text, Okno.LblIleTowarow.Text}, [Is].EqualTo({Kol.DataBazy, "250"}))
        Assert.That(File.ReadLines(Path.Combine(FolderKopiiBazy(), "Baza " & Kol.NumerSeryjny & ".txt")).First, [Is].EqualTo(Kol.DataBazy))

        Wykonaj("UPDATE towary SET cena_det = ? WHERE kod = ?", 3.79D, Mleko)
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikaty.Last, [Does].EndWith("Liczba towarów dodanych: 0" & vbNewLine & "Liczba towarów zaktualizowanych: 1"))
        Assert.That(Pole(Mleko, "selling_price").GetDecimal, [Is].EqualTo(3.79D))
    End Sub

    ''' <summary>
    ''' By default neither a purchase-price change nor a stock change is sent. With "all but stock",
    ''' Mleko's purchase price goes and Chleb keeps its old stock of 35.5. With "all changes", the
    ''' new stock of 99 goes too.
    ''' </summary>
    <Test>
    Public Sub SyncMethodDecidesWhichChangesAreSent()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        Wyslij(Okno.ButWyslijZmiany)
        Wykonaj("UPDATE towary SET cena_zak = ? WHERE kod = ?", 9D, Mleko)
        Wykonaj("UPDATE towary SET stan = ? WHERE kod = ?", 99D, Chleb)

        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikat("Liczba towarów zaktualizowanych: 0"), [Is].True, "labels only")
        Okno.RadioSyncZmianyPozaStanem.Checked = True
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikaty.Last, [Does].EndWith("Liczba towarów zaktualizowanych: 1"), "all but the stock")
        Assert.That(Pole(Mleko, "purchase_price").GetDecimal, [Is].EqualTo(9D))
        Assert.That(Pole(Chleb, "stock").GetDecimal, [Is].EqualTo(35.5D))
        Okno.RadioSyncWszystZmiany.Checked = True
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikaty.Last, [Does].EndWith("Liczba towarów zaktualizowanych: 1"), "all changes")
        Assert.That(Pole(Chleb, "stock").GetDecimal, [Is].EqualTo(99D))
    End Sub

    <Test>
    Public Sub CopyFileIsUsedOnlyWhileItsDateMatchesTheCollector()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        Wyslij(Okno.ButWyslijZmiany)
        Kol.Towary(Mleko) = JsonDocument.Parse("{""code"":""" & Mleko & """,""name"":""Zmienione w kolektorze""}").RootElement
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikat("Liczba towarów zaktualizowanych: 0"), [Is].True, "the copy file is trusted")
        Assert.That(Pole(Mleko, "name").GetString, [Is].EqualTo("Zmienione w kolektorze"))

        Kol.DataBazy = "2020-01-01 00:00:00"
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikaty.Last, [Does].EndWith("Liczba towarów zaktualizowanych: 1"), "the collector's own products are read")
        Assert.That(Pole(Mleko, "name").GetString, [Is].EqualTo("Mleko 3,2% 1l"))
    End Sub

    ''' <summary>
    ''' Without Nazwa, nothing reaches the collector and the panel is enabled again, so the user can
    ''' still work.
    ''' </summary>
    <Test>
    Public Sub QueryWithoutARequiredFieldSendsNothing()
        Ustaw("Zapytanie SQL", "SELECT kod AS Kod, cena_det AS CenaDet FROM towary")
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        Wyslij(Okno.ButWyslijZmiany)
        Assert.That(Komunikat("Brakuje w bazie danych obowiązkowego pola:" & vbNewLine & " - Nazwa" & vbNewLine & "Transmicja"), [Is].True)
        Assert.That(Kol.Towary, [Is].Empty)
        Assert.That(Okno.PanelWew.Enabled, [Is].True)
    End Sub

    ''' <summary>
    ''' A product added behind the program's back, followed by a Status refresh, leaves the
    ''' collector non-empty, so the program asks about clearing it. Answering Yes removes "stary".
    ''' Answering No keeps the 250 products, so every one of them counts as updated rather than
    ''' added.
    ''' </summary>
    <Test>
    Public Sub SendAllOffersToClearTheCollectorFirst()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno)
        Kol.Towary("stary") = JsonDocument.Parse("{""code"":""stary"",""name"":""Stary towar""}").RootElement
        Okno.ButStatus.PerformClick()
        Wyslij(Okno.ButWyslijWszystko)
        Assert.That(Komunikat("Czy chcesz usunąć z kolektora dotychczasowe towary"), [Is].True)
        Assert.That(Komunikat("Liczba towarów dodanych: 250"), [Is].True)
        Assert.That(Kol.Towary.ContainsKey("stary"), [Is].False)

        OdpowiedzNaPytanie = DialogResult.No
        Wyslij(Okno.ButWyslijWszystko)
        Assert.That(Komunikat("Liczba towarów dodanych: 0" & vbNewLine & "Liczba towarów zaktualizowanych: 250"), [Is].True)
        Assert.That(Kol.Towary.Count, [Is].EqualTo(250))
    End Sub

    ''' <summary>
    ''' The documents file yields five files in the documents folder and an empty list in the
    ''' collector. The read ends without its own message, and the products are sent afterwards.
    ''' </summary>
    <Test>
    Public Sub SynchronizeReceivesTheDocumentsQuietlyThenSendsTheChanges()
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno, Path.Combine(TestContext.CurrentContext.TestDirectory, "dokumenty.json"))
        Wyslij(Okno.ButSynchronizuj)
        Assert.That(Directory.GetFiles(KatalogDokumentow).Length, [Is].EqualTo(5))
        Assert.That(Kol.Dokumenty, [Is].Empty)
        Assert.That(Kol.Towary.Count, [Is].EqualTo(250))
        Assert.That(Komunikat("Odczyt zakończony"), [Is].False)
        Assert.That(Komunikat("Liczba towarów dodanych: 250"), [Is].True)
    End Sub

    ''' <summary>
    ''' Synchronisation starts from the connection itself with no button, so the test polls until
    ''' the products have arrived and the final message has shown.
    ''' </summary>
    <Test>
    Public Sub ConnectingSynchronizesByItselfWhenSoSet()
        Ustaw("Synchronizuj automatycznie przy połączeniu", "Tak")
        Okno = UruchomOkno()
        Kol = PolaczKolektor(Okno, Path.Combine(TestContext.CurrentContext.TestDirectory, "dokumenty.json"))
        Assert.That(Czekaj(Function() Kol.Towary.Count = 250 AndAlso Komunikat("Transmisja zakończona pomyślnie")), [Is].True)
        Assert.That(Kol.Dokumenty, [Is].Empty)
        Assert.That(Directory.GetFiles(KatalogDokumentow).Length, [Is].EqualTo(5))
    End Sub
End Class
