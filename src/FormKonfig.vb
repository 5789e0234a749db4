' Configuration window: it loads stored settings into its controls, writes them back, and tests
' the database query the user enters. On load, each control is filled from a parameter in the
' Konfiguracja section, and saving writes the same keys back. Saving also stops Module1.SerwerTCP
' and has the main window reread the configuration. The connection-type and authorization radio
' buttons drive two things: the CheckedChanged handlers that refill ComboName and enable the user
' and password boxes, and DajPolaczenie, which builds the ODBC connection from the same controls.
' TestTow runs the SQL over that connection, shows the rows in a FormWynikSQL grid, lists the
' expected product columns that are missing and returns the row count.
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.IO
Imports System.Net

Public Class FormKonfig

    ''' <summary>
    ''' Fills every control from stored parameters. Everything sits in one Try, so the first
    ''' exception silently ends loading: for example, a failing host-name lookup leaves the IP,
    ''' port, sync, authorization, connection and SQL controls at their designer values.
    ''' </summary>
    Private Sub FormKonfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            TextKatalogNaPliki.Text = Module1.OdczytParam("Konfiguracja", "Katalog Plików", "")
            TextUser.Text = Module1.OdczytParam("Konfiguracja", "User", "sa")
            Dim Szyfrowanie As New Szyfrowanie
            Try
                ' The stored value is passed through Szyfrowanie.Decrypt, and any exception from
                ' it just leaves the password box empty instead of aborting the load.
                TextPass.Text = Szyfrowanie.Decrypt(Module1.OdczytParam("Konfiguracja", "Pass", ""))
            Catch ex As Exception
                TextPass.Text = ""
            End Try
            ' Any stored value other than "Długi" selects the short output format.
            If Module1.OdczytParam("Konfiguracja", "Format pliku wyjściowego IR_READ", "Długi") = "Długi" Then RadioFormatWyDlugi.Checked = True Else RadioFormatWyKrotki.Checked = True

            'Adresy IP i port
            ComboAdresIP.Items.Clear()
            ComboAdresIP.Items.Add("(wszystkie adresy lokalne)")
            ' The remaining entries are the addresses the local host name resolves to, so the user
            ' can bind the listener to one of them.
            Dim IPs() As IPAddress = Dns.GetHostEntry(Dns.GetHostName()).AddressList
            For i As Integer = 0 To IPs.GetUpperBound(0)
                ComboAdresIP.Items.Add(IPs(i).ToString)
            Next
            ' The text is set directly, so a stored address that is no longer in the list still
            ' appears as typed.
            ComboAdresIP.Text = Module1.OdczytParam("Konfiguracja", "Adres IP", "0.0.0.0")
            TextPortTCP.Text = Module1.OdczytParam("Konfiguracja", "Port TCP", "4040")
            If ComboAdresIP.Text = "0.0.0.0" Then ComboAdresIP.Text = "(wszystkie adresy lokalne)"

            CheckUruchomZminimalizowane.Checked = Module1.OdczytParam("Konfiguracja", "Uruchom zminimalizowane", "Nie") = "Tak"
            'Synchronizacja
            CheckSyncAuto.Checked = Module1.OdczytParam("Konfiguracja", "Synchronizuj automatycznie przy połączeniu", "Nie") = "Tak"
            CheckSyncPokazOkno.Checked = Module1.OdczytParam("Konfiguracja", "Pokaż okno komunikacji", "Tak") = "Tak"
            ' Any value other than the first two, including the saved "zmiany istotne dla wydruku
            ' etykiety", selects the third method.
            If Module1.OdczytParam("Konfiguracja", "Metoda synchronizacji", "nic") = "wszystkie zmiany" Then
                RadioSyncWszystZmiany.Checked = True
            ElseIf Module1.OdczytParam("Konfiguracja", "Metoda synchronizacji", "nic") = "wszystkie zmiany poza stanem magazynu" Then
                RadioSyncZmianyPozaStanem.Checked = True
            Else
                RadioSyncZmianyIstotneEtyk.Checked = True
            End If
            ' Any value other than these two, including the saved "Użytkownik i hasło", selects
            ' user-and-password authorization.
            If Module1.OdczytParam("Konfiguracja", "Autoryzacja", "Połączenie zaufane") = "Połączenie zaufane" Then
                RadioTrust.Checked = True
            ElseIf Module1.OdczytParam("Konfiguracja", "Autoryzacja", "Połączenie zaufane") = "z konfiguracji ODBC" Then
                RadioDsn.Checked = True
            Else
                RadioAuth.Checked = True
            End If
            ' Anything other than the two ODBC types, including the saved "Connection String",
            ' selects connection-string mode. Checking a radio here fires
            ' RadioODBC_CheckedChanged, which refills ComboName's list before its text is set
            ' below.
            Select Case Module1.OdczytParam("Konfiguracja", "Typ połączenia", "ODBC użytkownika")
                Case "ODBC użytkownika"
                    RadioODBCuser.Checked = True
                Case "ODBC systemowe"
                    RadioODBCsys.Checked = True
                Case Else
                    RadioConnectionString.Checked = True
            End Select
            ' Depending on the connection type, ComboName holds either a DSN name or a full
            ' connection string.
            ComboName.Text = Module1.OdczytParam("Konfiguracja", "Baza danych", "")
            TextProgramMag.Text = Module1.OdczytParam("Konfiguracja", "Program magazynowy", "")
            TextSQL.Text = Module1.OdczytParam("Konfiguracja", "Zapytanie SQL", "")


        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Validates the file folder, writes every setting, then stops the TCP server and has the main
    ''' window reload the configuration. Any failure shows the message and keeps the form open.
    ''' </summary>
    Private Sub ButZapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButZapisz.Click
        ' zapisz
        Try
            ' The folder is the only value that is checked; saving stops here without writing
            ' anything if it is blank.
            If TextKatalogNaPliki.Text.Trim = "" Then
                MessageBox.Show("Wskaż folder dla plików odczytanych z kolektora", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Module1.ZapiszParam("Konfiguracja", "Katalog Plików", TextKatalogNaPliki.Text.Trim)
            Module1.ZapiszParam("Konfiguracja", "User", TextUser.Text.Trim)
            Dim Szyfrowanie As New Szyfrowanie
            ' The password is stored encrypted under "Pass" on every save, and Load reads it back
            ' only from that key.
            Module1.ZapiszParam("Konfiguracja", "Pass", Szyfrowanie.Encrypt(TextPass.Text))

            'Adresy IP i port
            If ComboAdresIP.Text = "(wszystkie adresy lokalne)" Then ComboAdresIP.Text = "0.0.0.0"
            Module1.ZapiszParam("Konfiguracja", "Adres IP", ComboAdresIP.Text)
            Module1.ZapiszParam("Konfiguracja", "Port TCP", TextPortTCP.Text)
            'Uruchomienie w tray, synchronizacja, metoda
            Module1.ZapiszParam("Konfiguracja", "Uruchom zminimalizowane", IIf(CheckUruchomZminimalizowane.Checked, "Tak", "Nie"))
            Module1.ZapiszParam("Konfiguracja", "Synchronizuj automatycznie przy połączeniu", IIf(CheckSyncAuto.Checked, "Tak", "Nie"))
            Module1.ZapiszParam("Konfiguracja", "Pokaż okno komunikacji", IIf(CheckSyncPokazOkno.Checked, "Tak", "Nie"))
            ' The three sync radios are separate Ifs, so exactly one write happens when one radio
            ' is checked; the strings must match what FormKonfig_Load compares against.
            If RadioSyncWszystZmiany.Checked = True Then Module1.ZapiszParam("Konfiguracja", "Metoda synchronizacji", "wszystkie zmiany")
            If RadioSyncZmianyPozaStanem.Checked = True Then Module1.ZapiszParam("Konfiguracja", "Metoda synchronizacji", "wszystkie zmiany poza stanem magazynu")
            If RadioSyncZmianyIstotneEtyk.Checked = True Then Module1.ZapiszParam("Konfiguracja", "Metoda synchronizacji", "zmiany istotne dla wydruku etykiety")
            'Format pliku wyjściowego
            If RadioFormatWyDlugi.Checked Then Module1.ZapiszParam("Konfiguracja", "Format pliku wyjściowego IR_READ", "Długi")
            If RadioFormatWyKrotki.Checked Then Module1.ZapiszParam("Konfiguracja", "Format pliku wyjściowego IR_READ", "Krótki")
            'Autoryzacja
            If RadioTrust.Checked Then
                Module1.ZapiszParam("Konfiguracja", "Autoryzacja", "Połączenie zaufane")
            ElseIf RadioDsn.Checked Then
                Module1.ZapiszParam("Konfiguracja", "Autoryzacja", "z konfiguracji ODBC")
            Else
                ' For user-and-password authorization, the user and encrypted password are also
                ' written under the keys "Użytkownik" and "Hasło".
                Module1.ZapiszParam("Konfiguracja", "Autoryzacja", "Użytkownik i hasło")
                Module1.ZapiszParam("Konfiguracja", "Użytkownik", TextUser.Text)
                Module1.ZapiszParam("Konfiguracja", "Hasło", Szyfrowanie.Encrypt(TextPass.Text))
            End If
            ' Connection-string mode also writes the encrypted password under "Hasło", whatever
            ' authorization radio is set.
            If RadioConnectionString.Checked Then Module1.ZapiszParam("Konfiguracja", "Hasło", Szyfrowanie.Encrypt(TextPass.Text))
            'Rodzaj połączenia i baza
            If RadioODBCuser.Checked Then Module1.ZapiszParam("Konfiguracja", "Typ połączenia", "ODBC użytkownika")
            If RadioODBCsys.Checked Then Module1.ZapiszParam("Konfiguracja", "Typ połączenia", "ODBC systemowe")
            If RadioConnectionString.Checked Then Module1.ZapiszParam("Konfiguracja", "Typ połączenia", "Connection String")
            Module1.ZapiszParam("Konfiguracja", "Baza danych", ComboName.Text)
            Module1.ZapiszParam("Konfiguracja", "Program magazynowy", TextProgramMag.Text)
            'SQL
            Module1.ZapiszParam("Konfiguracja", "Zapytanie SQL", TextSQL.Text)

            'zatrzymaj nasłuchiwanie i uruchom je ponownie
            Try
                ' An error while stopping the server is ignored so that the configuration reload
                ' below still runs.
                If Module1.SerwerTCP IsNot Nothing Then Module1.SerwerTCP.Stop()
            Catch ex As Exception
            End Try
            ' The reload happens only after every parameter has been written, so the main window
            ' reads the new values.
            Module1.OknoGlowne.WczytajKonfiguracje()

            Me.Close()

        Catch ex As Exception
            MessageBox.Show("Wystąpił błąd przy zapisie konfiguracji" & vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ButAnuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAnuluj.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the SQL from TextSQL and returns the number of rows read, or 0 when there are none.
    ''' With BezBleduItabeli True, errors are swallowed and the result window is not shown. Passing
    ''' OknoSQL reuses that window and shows every row; otherwise a new window shows at most 200
    ''' rows.
    ''' </summary>
    Friend Function TestTow(Optional ByVal BezBleduItabeli As Boolean = False, Optional ByVal OknoSQL As FormWynikSQL = Nothing) As Integer
        ' testuję towary
        Dim LiczbaPozycji As Integer = 0
        LblProszeCzekac.Visible = True
        ' DoEvents lets the "please wait" label paint before the blocking connect and query.
        Application.DoEvents()
        Dim PolaczenieSQL As Odbc.OdbcConnection = Nothing
        Try
            PolaczenieSQL = Me.DajPolaczenie()
            Dim cmd As New OdbcCommand
            cmd.Connection = PolaczenieSQL
            ' The 7-second command timeout matches the connection timeout set in DajPolaczenie.
            cmd.CommandTimeout = 7
            cmd.CommandText = TextSQL.Text
            Dim dr As OdbcDataReader = cmd.ExecuteReader()

            ' An empty result only shows a message: no window is opened, and the function returns
            ' 0.
            If dr.HasRows = False Then
                MessageBox.Show("Połączenie nawiązane pomyślnie" & vbNewLine & _
                                "Zapytanie SQL poprawne, ale nie zwróciło danych", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' wyświetlam towary jeżeli wczesniej ich nie wyświetlno
                Dim FormWynikSQL As FormWynikSQL
                ' A reused window has its grid hidden and its rows and columns cleared, so the new
                ' result doesn't mix with the old one.
                If OknoSQL Is Nothing Then
                    FormWynikSQL = New FormWynikSQL
                Else
                    FormWynikSQL = OknoSQL
                    FormWynikSQL.DataGridViewWynik.Visible = False
                    FormWynikSQL.DataGridViewWynik.Rows.Clear()
                    FormWynikSQL.DataGridViewWynik.Columns.Clear()
                    Application.DoEvents()
                End If
                Dim Komunikat As String = ""
                Dim JestKod As Boolean = False
                Dim JestNazwa As Boolean = False
                Dim JestCenaDet As Boolean = False
                Dim JestCenaZak As Boolean = False
                Dim JestStan As Boolean = False
                Dim JestStawkaVAT As Boolean = False
                Dim JestJednostka As Boolean = False
                Dim JestGrupa As Boolean = False
                Dim JestProducent As Boolean = False
                Dim JestPrzelicznik As Boolean = False
                Dim JestJednostkaPrzelicz As Boolean = False
                Dim JestDataZmiany As Boolean = False
                Dim JestCKU As Boolean = False
                Dim JestPLU As Boolean = False
                Dim JestSymbol As Boolean = False
                Dim JestIndeks As Boolean = False
                Dim JestId As Boolean = False
                ' kolumny w datagrid
                For i As Integer = 0 To dr.FieldCount - 1
                    FormWynikSQL.DataGridViewWynik.Columns.Add(dr.GetName(i), dr.GetName(i))
                    If dr.GetName(i).ToLower = "kod" Then JestKod = True
                    If dr.GetName(i).ToLower = "nazwa" Then JestNazwa = True
                    If dr.GetName(i).ToLower = "cenadet" Then JestCenaDet = True
                    If dr.GetName(i).ToLower = "cenazak" Then JestCenaZak = True
                    If dr.GetName(i).ToLower = "stan" Then JestStan = True
                    If dr.GetName(i).ToLower = "stawkavat" Then JestStawkaVAT = True
                    If dr.GetName(i).ToLower = "jednostka" Then JestJednostka = True
                    If dr.GetName(i).ToLower = "grupa" Then JestGrupa = True
                    If dr.GetName(i).ToLower = "producent" Then JestProducent = True
                    If dr.GetName(i).ToLower = "przelicznik" Then JestPrzelicznik = True
                    If dr.GetName(i).ToLower = "jednostkaprzelicz" Then JestJednostkaPrzelicz = True
                    If dr.GetName(i).ToLower = "datazmiany" Then JestDataZmiany = True
                    If dr.GetName(i).ToLower = "cku" Then JestCKU = True
                    If dr.GetName(i).ToLower = "plu" Then JestPLU = True
                    If dr.GetName(i).ToLower = "symbol" Then JestSymbol = True
                    If dr.GetName(i).ToLower = "indeks" Then JestIndeks = True
                    If dr.GetName(i).ToLower = "id" Then JestId = True
                Next
                ' wyświetlenie danych w datagrid
                Dim IlePozycji As Integer = 0
                ' One buffer sized to the column count is refilled for every row before being
                ' handed to Rows.Add.
                Dim objects(dr.FieldCount - 1) As Object
                While dr.Read() = True
                    ' Example: with 350 rows and no OknoSQL, rows 0–199 are added and IlePozycji ends
                    ' at 350.
                    If IlePozycji < 200 Or Not OknoSQL Is Nothing Then
                        For i As Integer = 0 To dr.FieldCount - 1
                            objects(i) = dr(i)
                        Next
                        FormWynikSQL.DataGridViewWynik.Rows.Add(objects)
                    End If
                    IlePozycji += 1
                End While
                ' LiczbaPozycji is set only after all rows are read, so an exception earlier
                ' leaves the return value at 0.
                LiczbaPozycji = IlePozycji
                'wyświetlenie wyników
                Komunikat = "Połączenie nawiązane pomyślnie" & vbNewLine & _
                            "Zapytanie SQL poprawne"
                ' czy są wymagane pola?
                Dim WymaganePolaBrak As String = ""
                ' Each missing required field adds ", Name", and Substring(2) below drops the
                ' leading ", ". For example, missing Kod and Nazwa gives "Kod, Nazwa", which
                ' contains a comma, so the plural wording is chosen.
                If Not JestKod Then WymaganePolaBrak += ", Kod"
                If Not JestCenaDet Then WymaganePolaBrak += ", CenaDet"
                If Not JestNazwa Then WymaganePolaBrak += ", Nazwa"
                If WymaganePolaBrak <> "" Then
                    Komunikat &= vbNewLine & _
                        "ale brakuje " & IIf(WymaganePolaBrak.Substring(2).Contains(","), "obowiązkowych pól: ", "obowiązkowego pola: ") & WymaganePolaBrak.Substring(2)
                End If
                ' liczba pozycji
                Komunikat &= vbNewLine & vbNewLine & _
                    "Liczba wszystkich pozycji: " & IlePozycji
                ' This uses > 200 while the row filter uses < 200, so exactly 200 rows produce no
                ' "only 200 shown" note.
                If IlePozycji > 200 And OknoSQL Is Nothing Then Komunikat &= vbNewLine & _
                     "a wyświetlonych jest tylko 200 pierwszych."
                ' czy sa opcjonalne pola EtDruk i inne?
                Dim OpcjonalnePolaBrak As String = ""
                ' Optional columns follow the same ", Name" scheme; the message says these places
                ' will be empty on the collector.
                If Not JestCenaZak Then OpcjonalnePolaBrak += ", CenaZak"
                If Not JestStan Then OpcjonalnePolaBrak += ", Stan"
                If Not JestStawkaVAT Then OpcjonalnePolaBrak += ", StawkaVAT"
                If Not JestJednostka Then OpcjonalnePolaBrak += ", Jednostka"
                If Not JestGrupa Then OpcjonalnePolaBrak += ", Grupa"
                If Not JestProducent Then OpcjonalnePolaBrak += ", Producent"
                If Not JestPrzelicznik Then OpcjonalnePolaBrak += ", Przelicznik"
                If Not JestJednostkaPrzelicz Then OpcjonalnePolaBrak += ", JednostkaPrzelicz"
                If Not JestDataZmiany Then OpcjonalnePolaBrak += ", DataZmiany"
                If Not JestCKU Then OpcjonalnePolaBrak += ", CKU"
                If Not JestPLU Then OpcjonalnePolaBrak += ", PLU"
                If Not JestSymbol Then OpcjonalnePolaBrak += ", Symbol"
                If Not JestIndeks Then OpcjonalnePolaBrak += ", Indeks"
                If Not JestId Then OpcjonalnePolaBrak += ", Id"
                If OpcjonalnePolaBrak <> "" Then
                    Komunikat &= vbNewLine & vbNewLine & _
                        "W zapytaniu SQL nie podano " & IIf(OpcjonalnePolaBrak.Substring(2).Contains(","), "opcjonalnych pól: ", "opcjonalnego pola: ") & OpcjonalnePolaBrak.Substring(2) & "," & vbNewLine & _
                        "więc kolektorze będzie w " & IIf(OpcjonalnePolaBrak.Substring(2).Contains(","), "tych miejscach", "tym miejscu") & " pusto"
                End If
                FormWynikSQL.LabelWynik.Text = Komunikat
                ' kolory obostrzeń
                If WymaganePolaBrak <> "" Then
                    FormWynikSQL.LabelWynik.ForeColor = Color.Red
                ElseIf OpcjonalnePolaBrak <> "" Then
                    FormWynikSQL.LabelWynik.ForeColor = Color.DarkOrange
                End If
                ' wyświetlam
                If OknoSQL Is Nothing Then
                    FormWynikSQL.ButDod.Visible = True
                    FormWynikSQL.ButOk.Text = "Zamknij"
                    FormWynikSQL.OknoKonfig = Me
                Else
                    FormWynikSQL.ButDod.Visible = False
                    FormWynikSQL.ButOk.Text = "OK"
                    FormWynikSQL.DataGridViewWynik.Visible = True
                End If
                ' A silent call (BezBleduItabeli True) fills the window but doesn't show it.
                If BezBleduItabeli = False Then FormWynikSQL.Show()
            End If
            dr.Close()
            PolaczenieSQL.Close()
        Catch ex As Exception
            ' On failure the connection is closed. Only a non-silent call hides the wait label and
            ' rethrows; a silent call falls through and returns the count so far.
            If PolaczenieSQL IsNot Nothing Then PolaczenieSQL.Close()
            If BezBleduItabeli = False Then
                LblProszeCzekac.Visible = False
                Throw ex
            End If
        End Try
        LblProszeCzekac.Visible = False
        Application.DoEvents()

        Return LiczbaPozycji
    End Function

    ''' <summary>
    ''' Runs TestTow in its normal, non-silent mode and turns any exception into a message box.
    ''' </summary>
    Private Sub ButTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButTest.Click
        ' test polaczenia
        Try
            TestTow()
        Catch ex As Exception
            ' The English login-failure phrase in the driver message is replaced with its Polish
            ' text; the rest of the message is shown unchanged.
            MessageBox.Show("Wystąpił błąd podczas połączenia z bazą danych" & vbNewLine & _
                            "(" & ex.Message.Replace("Login failed for user", "Błąd logowania dla użytkownika") & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick, or create, the folder for files received from the collector; cancelling
    ''' leaves the text box unchanged.
    ''' </summary>
    Private Sub ButWskazKatPlikow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWskazKatPlikow.Click
        ' katalog z plikami IR_WRITE
        Dim f1 As New FolderBrowserDialog
        f1.ShowNewFolderButton = True
        f1.Description = "Wskaż folder na pliki odebrane z kolektora"
        If f1.ShowDialog = DialogResult.OK Then
            TextKatalogNaPliki.Text = f1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Builds and opens an OdbcConnection from the current form controls rather than from saved
    ''' settings, so tests reflect unsaved edits. The caller must close the returned connection, as
    ''' TestTow does.
    ''' </summary>
    Public Function DajPolaczenie() As OdbcConnection
        ' tworzy połączenie ODBC z bazą danych
        Try
            Dim PolaczenieSQL As New OdbcConnection
            PolaczenieSQL.ConnectionTimeout = 7
            If RadioConnectionString.Checked Then
                ' Connection string
                PolaczenieSQL.ConnectionString = ComboName.Text.Replace("%%pass%", TextPass.Text)
            ElseIf RadioTrust.Checked Then
                ' trust
                Dim KeyOpenReg As RegistryKey
                Dim DriverSQL As String = ""
                Dim NazwaBazy As String = ""
                Dim NazwaSerwera As String = ""
                ' Trusted mode reads the chosen DSN's Server, Database and Driver values from the
                ' machine-wide ODBC.INI key and builds a driver-based string with
                ' Trusted_Connection=yes.
                KeyOpenReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\\ODBC\\ODBC.INI\\" & ComboName.Text, False)
                If KeyOpenReg Is Nothing Then
                    Throw New Exception("Brak podanego ODBC")
                Else
                    NazwaBazy = KeyOpenReg.GetValue("Database")
                    NazwaSerwera = KeyOpenReg.GetValue("Server")
                    Try
                        ' The driver path is reduced to its upper-cased file name; a missing
                        ' Driver value makes this call fail and becomes the "trusted only for"
                        ' error.
                        DriverSQL = Path.GetFileNameWithoutExtension(KeyOpenReg.GetValue("Driver")).ToUpper
                    Catch ex As Exception
                        Throw New Exception("Połączenie zaufane tylko dla Microsoft SQL Server 2005, 2008, 2012 i 2014")
                    Finally
                        KeyOpenReg.Close()
                    End Try
                    ' Order matters: SQLNCLI10 and SQLNCLI11 are tested before the shorter SQLNCLI
                    ' prefix, which would also match them. For example, a driver file
                    ' sqlncli11.dll gives "SQLNCLI11" and takes the 11.0 branch.
                    If DriverSQL.StartsWith("SQLNCLI10") Then
                        PolaczenieSQL.ConnectionString = "Driver={SQL Server Native Client 10.0};Server=" & NazwaSerwera & ";Database=" & NazwaBazy & ";Trusted_Connection=yes;"
                        ' 2012 itd.
                    ElseIf DriverSQL.StartsWith("SQLNCLI11") Then
                        PolaczenieSQL.ConnectionString = "Driver={SQL Server Native Client 11.0};Server=" & NazwaSerwera & ";Database=" & NazwaBazy & ";Trusted_Connection=yes;"
                    ElseIf DriverSQL.StartsWith("SQLNCLI") Then
                        PolaczenieSQL.ConnectionString = "Driver={SQL Native Client};Server=" & NazwaSerwera & ";Database=" & NazwaBazy & ";Trusted_Connection=yes;"
                    ElseIf DriverSQL.StartsWith("SQLSRV32") Then
                        ' 2000
                        PolaczenieSQL.ConnectionString = "Driver={SQL Server};Server=" & NazwaSerwera & ";Database=" & NazwaBazy & ";Trusted_Connection=yes;"
                    Else
                        Throw New Exception("Połączenie zaufane tylko dla Microsoft SQL Server 2005, 2008, 2012 i 2014")
                    End If
                End If
            ElseIf RadioDsn.Checked Then
                ' DSN
                PolaczenieSQL.ConnectionString = "DSN=" & ComboName.Text
            Else
                ' no trust
                PolaczenieSQL.ConnectionString = "DSN=" & ComboName.Text & ";Uid=" & TextUser.Text & ";Pwd=" & TextPass.Text
            End If
            ' Open uses the 7-second connection timeout, and any failure propagates to the caller.
            PolaczenieSQL.Open()

            Return PolaczenieSQL
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Connection-string mode disables the authorization radios and the user box but keeps the
    ''' password box enabled for the %%pass% placeholder. It also widens the drop-down to 800 for
    ''' long strings. Leaving that mode restores the radios and then re-applies the user and
    ''' password state from RadioAuthTrust_CheckedChanged.
    ''' </summary>
    Private Sub RadioConnectionString_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioConnectionString.CheckedChanged
        If RadioConnectionString.Checked Then
            LabelNazwaODBCConStr.Text = "&Connection string"
            LabelInfoOHasle.Visible = True
            RadioTrust.Enabled = False
            RadioAuth.Enabled = False
            RadioDsn.Enabled = False
            TextUser.Enabled = False
            TextPass.Enabled = True
            ComboName.DropDownWidth = 800
        Else
            LabelNazwaODBCConStr.Text = "&Nazwa połączenia ODBC"
            LabelInfoOHasle.Visible = False
            RadioTrust.Enabled = True
            RadioAuth.Enabled = True
            RadioDsn.Enabled = True
            RadioAuthTrust_CheckedChanged(sender, e)
            ComboName.DropDownWidth = 420
        End If
    End Sub

    ''' <summary>
    ''' This handler also listens to RadioConnectionString, so changing that radio runs both
    ''' handlers. It refills ComboName's list for the selected type and then updates the control
    ''' state.
    ''' </summary>
    Private Sub RadioODBC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioODBCsys.CheckedChanged, RadioODBCuser.CheckedChanged, RadioConnectionString.CheckedChanged
        If RadioODBCsys.Checked Then WypelnijComboODBC(True)
        If RadioODBCuser.Checked Then WypelnijComboODBC(False)
        If RadioConnectionString.Checked Then WypelnijComboConnectionString()
        RadioConnectionString_CheckedChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Lists the DSN names defined under ODBC.INI in the machine hive (system) or the user hive. If
    ''' the key is missing, the existing items are left as they are.
    ''' </summary>
    Public Sub WypelnijComboODBC(ByVal Systemowe As Boolean)
        Try
            Dim KeyOpenReg As RegistryKey
            If Systemowe = True Then
                KeyOpenReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\\ODBC\\ODBC.INI", False)
            Else
                KeyOpenReg = Registry.CurrentUser.OpenSubKey("SOFTWARE\\ODBC\\ODBC.INI", False)
            End If
            If KeyOpenReg IsNot Nothing Then
                ComboName.Items.Clear()
                ComboName.Items.AddRange(KeyOpenReg.GetSubKeyNames())
                KeyOpenReg.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Brak możliwości pobrania listy połączeń ODBC" & _
                            vbNewLine & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list with example connection strings for several drivers; placeholders such as
    ''' %%pass% are meant to be edited or substituted.
    ''' </summary>
    Public Sub WypelnijComboConnectionString()
        ComboName.Items.Clear()
        ComboName.Items.Add("Driver={SQL Native Client};Server=Nazwa_Komputera;Database=Baza_Danych;Trusted_Connection=yes;")
        ComboName.Items.Add("Driver={SQL Server};Server=Nazwa_Komputera;Database=Baza_Danych;Uid=Nazwa_użytkownika;Pwd=%%pass%;")
        ComboName.Items.Add("Driver={SQL Server Native Client 10.0};Server=Nazwa_Komputera;Database=Baza_Danych;Uid=Nazwa_użytkownika;Pwd=%%pass%;")
        ComboName.Items.Add("Driver={SQL Server Native Client 10.0};Server=Nazwa_Komputera;Database=Baza_Danych;Trusted_Connection=yes;")
        ComboName.Items.Add("Driver=Firebird/InterBase(r) driver;Uid=SYSDBA;Pwd=masterkey; DbName=d:\Katalog\Baza.fdb;")
        ComboName.Items.Add("Driver={PostgreSQL};Server=Adres_IP;Port=5432;Database=Baza_Danych;Uid=Nazwa_użytkownika;Pwd=%%pass%;")
        ComboName.Items.Add("Driver={MySQL ODBC 5.1 Driver};Server=localhost;Database=Baza_Danych; User=Nazwa_użytkownika;Password=%%pass%;Option=3;")
        ComboName.Items.Add("Driver={MySQL ODBC 5.1 Driver};Server=Adres_IP;Port=3306;Database=Baza_Danych;User=Nazwa_użytkownika; Password=%%pass%;Option=3;")
        ComboName.Items.Add("Driver={Microsoft Access Driver (*.mdb)};Dbq=C:\Baza.mdb;Uid=Admin;Pwd=;")
        ComboName.Items.Add("Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=C:\Baza.accdb;Uid=Admin;Pwd=;")
        ComboName.Items.Add("Driver={Microsoft Visual FoxPro Driver};SourceType=DBC;SourceDB=c:\myvfpdb.dbc;Exclusive=No;NULL=NO;Collate=Machine;BACKGROUNDFETCH=NO;DELETED=NO;")
        ComboName.Items.Add("Driver={Microsoft Visual FoxPro Driver};SourceType=DBF;SourceDB=c:\myvfpdbfolder;Exclusive=No;Collate=Machine;NULL=NO;DELETED=NO;BACKGROUNDFETCH=NO;")
    End Sub

    ''' <summary>
    ''' The user and password boxes are enabled only for user-and-password authorization.
    ''' </summary>
    Private Sub RadioAuthTrust_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioTrust.CheckedChanged, RadioAuth.CheckedChanged, RadioDsn.CheckedChanged
        TextUser.Enabled = RadioAuth.Checked
        TextPass.Enabled = RadioAuth.Checked
    End Sub

End Class
