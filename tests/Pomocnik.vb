Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Text.Json
Imports Microsoft.Win32

''' <summary>
''' Test helper: answers the message boxes that the code opens and keeps their text, starts the main
''' window as the program's Sub Main does, plays the collector with the stand-in, prepares the
''' settings and the made-up products table, and waits while the window works.
''' </summary>
Friend Module Pomocnik
    Friend Const PortTestowy As Integer = 40411
    Friend Const HasloTestowe As String = "etdruk"
    Friend Const PolaczenieTestowe As String = "Driver={PostgreSQL Unicode};Server=localhost;Port=5432;Database=etdruk;Uid=etdruk;Pwd=%%pass%;"
    Friend Const ZapytanieTestowe As String = "SELECT kod AS Kod, nazwa AS Nazwa, cena_det AS CenaDet, cena_zak AS CenaZak, stan AS Stan, " &
        "stawka_vat AS StawkaVAT, jednostka AS Jednostka, grupa AS Grupa, producent AS Producent, data_zmiany AS DataZmiany FROM towary"
    Friend ReadOnly KatalogTestu As String = Path.Combine(Path.GetTempPath(), "etdruk-testy-pliki")
    Friend ReadOnly KatalogDokumentow As String = Path.Combine(KatalogTestu, "dokumenty")
    Friend ReadOnly Komunikaty As New List(Of String)
    Friend OdpowiedzNaPytanie As DialogResult = DialogResult.Yes
    Private Zegar As Timer

    ''' <summary>A fresh start: no settings, no files, and the state of a new process.</summary>
    Friend Sub Przygotuj()
        ' Mono keeps the keys that it has opened in memory under the very path text used, so the
        ' values go one by one through the paths that Module1 writes.
        For Each Grupa As String In {"Konfiguracja", "Ustawienia okien\\FormWeWy"}
            Using Klucz As RegistryKey = Registry.CurrentUser.OpenSubKey($"SOFTWARE\\PELRIMEX\\{NazwaApl}\\{Grupa}", True)
                If Klucz IsNot Nothing Then Array.ForEach(Klucz.GetValueNames, AddressOf Klucz.DeleteValue)
            End Using
        Next
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\ODBC", False)
        If Directory.Exists(KatalogTestu) Then Directory.Delete(KatalogTestu, True)
        Directory.CreateDirectory(KatalogTestu)
        For Each Plik As String In Directory.GetFiles(FolderKopiiBazy(), "Baza *.txt")
            File.Delete(Plik)
        Next
        Komunikaty.Clear()
        OdpowiedzNaPytanie = DialogResult.Yes
        ZamknijAplikacje = False
        RozlaczKolektor = False
        DaneKolektora = Nothing
        SerwerTCP = Nothing
        If Zegar Is Nothing Then
            Zegar = New Timer With {.Interval = 20}
            AddHandler Zegar.Tick, AddressOf OdpowiedzOkienkom
            Zegar.Start()
        End If
    End Sub

    ''' <summary>Where FormWeWy keeps "Baza &lt;serial&gt;.txt".</summary>
    Friend Function FolderKopiiBazy() As String
        Return Path.GetDirectoryName(Application.LocalUserAppDataPath)
    End Function

    ''' <summary>Settings of a configured program, as FormKonfig saves them.</summary>
    Friend Sub Konfiguruj()
        Dim Szyfr As New Szyfrowanie
        Ustaw("Katalog Plików", KatalogDokumentow)
        Ustaw("Adres IP", "127.0.0.1")
        Ustaw("Port TCP", PortTestowy.ToString)
        Ustaw("Typ połączenia", "Connection String")
        Ustaw("Baza danych", PolaczenieTestowe)
        Ustaw("Pass", Szyfr.Encrypt(HasloTestowe))
        Ustaw("Hasło", Szyfr.Encrypt(HasloTestowe))
        Ustaw("Zapytanie SQL", ZapytanieTestowe)
    End Sub

    Friend Sub Ustaw(Nazwa As String, Wartosc As String)
        ZapiszParam("Konfiguracja", Nazwa, Wartosc)
    End Sub

    ''' <summary>The main window, created and shown as Application.Run(New FormWeWy) does in a new process.</summary>
    Friend Function UruchomOkno() As FormWeWy
        JsonOptions = New JsonSerializerOptions
        ZamknijAplikacje = False
        Dim Okno As New FormWeWy
        Okno.Show()
        Application.DoEvents()
        Return Okno
    End Function

    Friend Function OtwarteOkno(Of T As Form)() As T
        Czekaj(Function() Application.OpenForms.OfType(Of T).Any)
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    ''' <summary>Starts the collector stand-in and waits until the window shows it.</summary>
    Friend Function PolaczKolektor(Okno As FormWeWy, Optional PlikDokumentow As String = "") As Kolektor
        Dim Kol As New Kolektor(PlikDokumentow)
        Dim Watek As New Threading.Thread(Sub() Kol.Pracuj("127.0.0.1", PortTestowy)) With {.IsBackground = True}
        Watek.Start()
        Assert.That(Czekaj(Function() Okno.LblNumerSeryjny.Text = Kol.NumerSeryjny AndAlso Okno.PanelWew.Enabled), "the window did not show the collector")
        Return Kol
    End Function

    ''' <summary>Ends the collector, the listener and every window, as closing the program does.</summary>
    Friend Sub Zakoncz(Kol As Kolektor)
        If Kol IsNot Nothing Then Kol.Zatrzymaj()
        ZamknijAplikacje = True
        Try
            If SerwerTCP IsNot Nothing Then SerwerTCP.Stop()
        Catch ex As Exception
        End Try
        Czekaj(Function() Not JestPodlaczonyKolektor)
        For Each Okno As Form In Application.OpenForms.Cast(Of Form).ToArray
            Okno.Close()
            Okno.Dispose()
        Next
    End Sub

    ''' <summary>Lets the window work (timers, message boxes) until the condition holds.</summary>
    Friend Function Czekaj(Warunek As Func(Of Boolean), Optional Sekundy As Double = 15) As Boolean
        Dim Koniec As Date = Now.AddSeconds(Sekundy)
        Do
            Application.DoEvents()
            If Warunek() Then Return True
            Threading.Thread.Sleep(10)
        Loop While Now < Koniec
        Return False
    End Function

    Friend Function Komunikat(Fragment As String) As Boolean
        Return Komunikaty.Any(Function(k) k.Contains(Fragment))
    End Function

    ' Mono's message box is a form of its own: its text is kept and it is answered at once.
    Private Sub OdpowiedzOkienkom(sender As Object, e As EventArgs)
        For Each Okno As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Okno.GetType.Name = "MessageBoxForm" AndAlso Okno.DialogResult = DialogResult.None Then
                Dim Pola As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                Komunikaty.Add(CStr(Okno.GetType.GetField("msgbox_text", Pola).GetValue(Okno)))
                Dim Przyciski As MessageBoxButtons = CType(Okno.GetType.GetField("msgbox_buttons", Pola).GetValue(Okno), MessageBoxButtons)
                Okno.DialogResult = If(Przyciski = MessageBoxButtons.YesNo, OdpowiedzNaPytanie, DialogResult.OK)
            End If
        Next
    End Sub

    ''' <summary>Loads tests/produkty.sql into the test database.</summary>
    Friend Sub WczytajProdukty()
        Wykonaj(File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "produkty.sql")))
    End Sub

    Friend Sub Wykonaj(Sql As String, ParamArray Wartosci() As Object)
        Using Polaczenie As New OdbcConnection(PolaczenieTestowe.Replace("%%pass%", HasloTestowe))
            Polaczenie.Open()
            Using Polecenie As New OdbcCommand(Sql, Polaczenie)
                For Each Wartosc As Object In Wartosci
                    Polecenie.Parameters.AddWithValue("p" & Polecenie.Parameters.Count, Wartosc)
                Next
                Polecenie.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module

''' <summary>The fixtures that run the main window with a collector: both end as the program does.</summary>
Public MustInherit Class TestyOknaZKolektorem
    Protected Okno As FormWeWy
    Protected Kol As Kolektor

    <TearDown>
    Public Sub Koniec()
        Zakoncz(Kol)
        Kol = Nothing
    End Sub
End Class
