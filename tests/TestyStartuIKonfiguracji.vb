Imports System.Net.Sockets
Imports Microsoft.Win32

''' <summary>The start, the configuration window and the vendor logo.</summary>
<TestFixture>
Public Class TestyStartuIKonfiguracji
    ''' <summary>
    ''' Only Przygotuj runs here, so a test that needs a saved configuration calls Konfiguruj
    ''' itself.
    ''' </summary>
    <SetUp>
    Public Sub Start()
        Przygotuj()
    End Sub

    ''' <summary>
    ''' Each test ends with Zakoncz, with no collector to release.
    ''' </summary>
    <TearDown>
    Public Sub Koniec()
        Zakoncz(Nothing)
    End Sub

    ''' <summary>
    ''' True when something accepts a connection on the port (the client is closed at once); a
    ''' refused connection raises SocketException, which gives False.
    ''' </summary>
    Private Shared Function Nasluchuje(Port As Integer) As Boolean
        Try
            Using Klient As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    <Test>
    Public Sub ConfiguredStartListensOnTheSavedPortAndStartsTheTimer()
        Konfiguruj()
        Dim Okno As FormWeWy = UruchomOkno()
        ' With a configuration, the window listens on the saved port, enables TimerSprwTle and
        ' shows no message.
        Assert.That(Czekaj(Function() Nasluchuje(PortTestowy)), [Is].True)
        Assert.That(Okno.TimerSprwTle.Enabled, [Is].True)
        Assert.That(Komunikaty, [Is].Empty)
        Assert.That(Okno.Text, [Is].EqualTo("Komunikacja z kolektorem"))
    End Sub

    <Test>
    Public Sub UnconfiguredStartAsksAndOpensTheConfiguration()
        ' Without a configuration, the user is told, the configuration window opens, no listener
        ' is created and the buttons stay disabled.
        Dim Okno As FormWeWy = UruchomOkno()
        Assert.That(Komunikat("nie jest skonfigurowany"), [Is].True)
        Assert.That(OtwarteOkno(Of FormKonfig)(), [Is].Not.Null)
        Assert.That(SerwerTCP, [Is].Null)
        Assert.That(Okno.PanelPrzyciski.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub SavedSettingsComeBackAndListeningMovesToTheNewPort()
        Konfiguruj()
        Dim Okno As FormWeWy = UruchomOkno()
        Okno.MenuKonfiguracja.PerformClick()
        Dim Konfig As FormKonfig = OtwarteOkno(Of FormKonfig)()
        Konfig.TextKatalogNaPliki.Text = KatalogTestu
        Konfig.TextPortTCP.Text = (PortTestowy + 1).ToString
        Konfig.RadioSyncWszystZmiany.Checked = True
        Konfig.CheckSyncAuto.Checked = True
        Konfig.CheckUruchomZminimalizowane.Checked = True
        Konfig.RadioODBCuser.Checked = True
        Konfig.RadioAuth.Checked = True
        Konfig.ComboName.Text = "etdruk"
        Konfig.TextUser.Text = "magazyn"
        Konfig.TextPass.Text = "tajne hasło"
        Konfig.TextSQL.Text = "SELECT 1"
        ' Saving closes the form and stores the password in a form that is neither the typed text
        ' nor empty. Listening moves to the new port and the old port is released. The sync choice
        ' appears in the main window too.
        Konfig.ButZapisz.PerformClick()

        Assert.That(Konfig.IsDisposed, [Is].True)
        Assert.That(OdczytParam("Konfiguracja", "Pass", ""), [Is].Not.EqualTo("tajne hasło").And.Not.Empty)
        Assert.That(Czekaj(Function() Nasluchuje(PortTestowy + 1)), [Is].True)
        Assert.That(Nasluchuje(PortTestowy), [Is].False)
        Assert.That(Okno.RadioSyncWszystZmiany.Checked, [Is].True)

        ' A new configuration form loads every saved value back, with the password decrypted to
        ' the typed text.
        Dim Nowy As New FormKonfig
        Nowy.Show()
        Assert.That(Nowy.TextKatalogNaPliki.Text, [Is].EqualTo(KatalogTestu))
        Assert.That(Nowy.TextPortTCP.Text, [Is].EqualTo((PortTestowy + 1).ToString))
        Assert.That(Nowy.RadioSyncWszystZmiany.Checked And Nowy.CheckSyncAuto.Checked And Nowy.CheckUruchomZminimalizowane.Checked, [Is].True)
        Assert.That(Nowy.RadioODBCuser.Checked And Nowy.RadioAuth.Checked, [Is].True)
        Assert.That(Nowy.ComboName.Text, [Is].EqualTo("etdruk"))
        Assert.That(Nowy.TextUser.Text, [Is].EqualTo("magazyn"))
        Assert.That(Nowy.TextPass.Text, [Is].EqualTo("tajne hasło"))
        Assert.That(Nowy.TextSQL.Text, [Is].EqualTo("SELECT 1"))
    End Sub

    <Test>
    Public Sub EmptyFolderIsRefusedAndCancelSavesNothing()
        Dim Konfig As New FormKonfig
        Konfig.Show()
        ' A folder of spaces only is refused with a message, and the form stays open.
        Konfig.TextKatalogNaPliki.Text = "  "
        Konfig.TextSQL.Text = "SELECT 1"
        Konfig.ButZapisz.PerformClick()
        Assert.That(Komunikat("Wskaż folder dla plików odczytanych z kolektora"), [Is].True)
        Assert.That(Konfig.IsDisposed, [Is].False)
        Konfig.TextKatalogNaPliki.Text = KatalogTestu
        ' Cancel closes without saving, so reading the SQL query gives back the default passed in.
        Konfig.ButAnuluj.PerformClick()
        Assert.That(Konfig.IsDisposed, [Is].True)
        Assert.That(OdczytParam("Konfiguracja", "Zapytanie SQL", "brak"), [Is].EqualTo("brak"))
    End Sub

    <Test>
    Public Sub ConnectionTypeFillsTheNameListAndAuthorizationEnablesUserAndPassword()
        ' Two user DSN keys under HKCU ODBC.INI are what the name list is filled from when the
        ' user DSN type is selected, which is the default.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\etdruk").Close()
        Registry.CurrentUser.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\magazyn").Close()
        Dim Konfig As New FormKonfig
        Konfig.Show()
        Assert.That(Konfig.RadioODBCuser.Checked, [Is].True)
        Assert.That(Konfig.ComboName.Items.Cast(Of String), [Is].EquivalentTo({"etdruk", "magazyn"}))

        ' The connection-string type swaps in 12 templates. Only the password stays enabled; user
        ' and authorization are disabled.
        Konfig.RadioConnectionString.Checked = True
        Assert.That(Konfig.ComboName.Items.Count, [Is].EqualTo(12))
        Assert.That(Konfig.ComboName.Items.Cast(Of String).Any(Function(s) s.StartsWith("Driver={PostgreSQL}")), [Is].True)
        Assert.That(Konfig.TextPass.Enabled And Not Konfig.TextUser.Enabled And Not Konfig.RadioAuth.Enabled, [Is].True)

        Konfig.RadioODBCuser.Checked = True
        Assert.That(Konfig.ComboName.Items.Count, [Is].EqualTo(2))
        ' Authorization enables both user and password; the DSN option disables both.
        Konfig.RadioAuth.Checked = True
        Assert.That(Konfig.TextUser.Enabled And Konfig.TextPass.Enabled, [Is].True)
        Konfig.RadioDsn.Checked = True
        Assert.That(Konfig.TextUser.Enabled Or Konfig.TextPass.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub StoredPasswordsDecryptOnlyWhatWasEncrypted()
        Dim Szyfr As New Szyfrowanie
        ' Polish letters survive the round trip, and an empty string maps to empty both ways.
        Assert.That(Szyfr.Decrypt(Szyfr.Encrypt("Zażółć gęślą")), [Is].EqualTo("Zażółć gęślą"))
        Assert.That(Szyfr.Encrypt(""), [Is].Empty)
        Assert.That(Szyfr.Decrypt(""), [Is].Empty)
        ' Decrypt throws on text that is not Base64, and on 48 bytes of valid Base64 that Encrypt
        ' did not produce.
        Assert.That(Sub() Szyfr.Decrypt("to nie jest hasło"), Throws.Exception)
        Assert.That(Sub() Szyfr.Decrypt(Convert.ToBase64String(New Byte(47) {})), Throws.Exception)
    End Sub

    <Test>
    Public Sub LogoOpensTheVendorPageInTheSystemBrowser()
        Konfiguruj()
        Dim Okno As FormWeWy = UruchomOkno()
        Dim Folder As String = IO.Path.Combine(KatalogTestu, "bin")
        Dim Zapis As String = IO.Path.Combine(KatalogTestu, "otwarto.txt")
        IO.Directory.CreateDirectory(Folder)
        ' A script named xdg-open, placed first on PATH, writes its first argument to otwarto.txt,
        ' so the test can read the address the logo click passed to it.
        IO.File.WriteAllText(IO.Path.Combine(Folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & Zapis & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(Folder, "xdg-open")).WaitForExit()
        Dim Sciezka As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Folder & ":" & Sciezka)
        Try
            ' A PictureBox has no PerformClick, so the protected Control.OnClick is invoked
            ' through reflection.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Okno.PicturePelrimex, {EventArgs.Empty})
            Assert.That(Czekaj(Function() IO.File.Exists(Zapis)), [Is].True)
            Assert.That(IO.File.ReadAllText(Zapis).Trim, [Does].StartWith("https://").And.Contain("etdruk"))
        Finally
            ' Restores PATH so later tests do not find the script.
            Environment.SetEnvironmentVariable("PATH", Sciezka)
        End Try
    End Sub
End Class
