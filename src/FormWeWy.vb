Imports System.IO
Imports System.Data.Odbc
Imports System.Threading
Imports System.Net.Sockets
Imports System.Drawing.Printing
Imports System.Text.Json
Imports Microsoft.Win32
Imports System.Data
Imports System.Globalization
Imports System.Text

''' <summary>
''' Moves data between an ODBC database and a connected collector. The form keeps the collector's
''' last reported state in its labels. Every exchange writes one JSON command to StrumienTCP, resets
''' LiczTCPNoop and waits a bounded number of polls for the matching reply.
''' </summary>
Public Class FormWeWy
    ''' <summary>
    ''' Abort flag shared by the send loop, both clearing routines and ZamknijApp. Wyslij clears it
    ''' before its product loop. Once it is set, every wait loop that tests it stops, and the
    ''' remaining products are not sent.
    ''' </summary>
    Private Przerwij As Boolean = False
    ''' <summary>
    ''' KatalogNaPliki is where received documents are written, and it ends with a backslash once
    ''' WczytajKonfiguracje has run. BazaDanych holds either a DSN name or a full connection string,
    ''' depending on the "Typ połączenia" setting read in DajPolaczenie.
    ''' </summary>
    Private KatalogNaPliki, UserSQL, Haslo, KatalogPlikow, BazaDanych As String
    Private UserPass As Boolean = False
    Private KasujBezPytania As Boolean = True 'Czy kasować dane z kolektora po odczycie (bez pytania)
    ''' <summary>
    ''' Captured once when the form is created, from the current culture. DodajPozycjeEdi rewrites
    ''' both comma and dot in quantities to this separator, so CDec, which parses with the current
    ''' culture, reads "2,5" and "2.5" alike as 2.5.
    ''' </summary>
    Private SeparatorDziesietny As String = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    ''' <summary>
    ''' Zmiany sends only rows that differ from the local copy of the collector's products. Wszystko
    ''' starts from an empty copy, so every row of the query is sent.
    ''' </summary>
    Public Enum TypTransmisji
        Zmiany
        Wszystko
    End Enum
    Public Enum JakieTowary
        WgKonfiguracji
        Wszystko
        TylkoWysylajNaUrz
    End Enum

    Private Sub FormWeWy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono raises Load again when ShowInTaskbar recreates the window; the settings are read once.
        If OknoGlowne Is Me Then Return
        PanelWysuwany.BackColor = Color.White
        LblRodzajTransm.Text = ""
        ' Assigned here so that the guard above returns on any later Load of this form.
        OknoGlowne = Me

        ' JsonOptions is the single options object passed to every Serialize and Deserialize call
        ' in this class. Case-insensitive matching set here is what lets replies with differently
        ' cased property names bind.
        JsonOptions.PropertyNameCaseInsensitive = True
        JsonOptions.WriteIndented = True

        OdczytajTylkoPoz(Me)
        ' Configuration is read last, after OknoGlowne and JsonOptions are ready. It starts the
        ' timer whose tick can run Odbierz and Wyslij, which both serialize with JsonOptions.
        WczytajKonfiguracje()
    End Sub
    ''' <summary>
    ''' Reads the settings and checks the minimal configuration. Only when both the files directory
    ''' and the database are set does it start the TCP listener thread and the polling timer. A
    ''' missing setting or any exception leaves both button panels disabled.
    ''' </summary>
    Friend Sub WczytajKonfiguracje()
        Try
            UserSQL = OdczytParam("Konfiguracja", "User", "")
            If OdczytParam("Konfiguracja", "Auth", "") = "UserPass" Then UserPass = True
            ' A trailing backslash is appended before the check, so an empty setting shows up
            ' below as the single string "\".
            KatalogPlikow = OdczytParam("Konfiguracja", "Katalog Plików", "") & "\"
            BazaDanych = OdczytParam("Konfiguracja", "Baza danych", "")

            ' Without a files directory or a database setting nothing else can work. The method
            ' offers the settings window, disables the buttons and returns before the listener and
            ' the timer are started.
            If KatalogPlikow = "\" Or BazaDanych = "" Then
                If MessageBox.Show("Program do obsługi kolektora EtDruk Android nie jest skonfigurowany" + vbNewLine + "Czy chcesz otworzyć konfigurację?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim Frm As New FormKonfig
                    Frm.Show()
                End If
                BlokujBut()
                Return
            End If

            ' The trailing backslash guaranteed below is what lets PrzetworzOdczyt build file
            ' names by plain concatenation and lets Odbierz test the directory as is.
            KatalogNaPliki = Trim(OdczytParam("Konfiguracja", "Katalog Plików", "") & " ")
            If Not KatalogNaPliki.EndsWith("\") Then KatalogNaPliki &= "\"

            ' The stored text selects one of three radio buttons, which Wyslij reads during change
            ' detection. Any unknown or missing value falls back to the narrowest option, which
            ' compares only the core fields and leaves purchase price, stock and change date out.
            If OdczytParam("Konfiguracja", "Metoda synchronizacji", "nic") = "wszystkie zmiany" Then
                RadioSyncWszystZmiany.Checked = True
            ElseIf OdczytParam("Konfiguracja", "Metoda synchronizacji", "nic") = "wszystkie zmiany poza stanem magazynu" Then
                RadioSyncZmianyPozaStanem.Checked = True
            Else
                RadioSyncZmianyIstotneEtyk.Checked = True
            End If

            ' Only the exact value "Tak" enables deletion without asking; a missing setting
            ' defaults to "Tak".
            If OdczytParam("Konfiguracja", "Kasuj bez pytania", "Tak") = "Tak" Then
                KasujBezPytania = True
            Else
                KasujBezPytania = False
            End If

            If OdczytParam("Konfiguracja", "Uruchom zminimalizowane", "Nie") = "Tak" Then
                ' Called from Load, Mono would show the window afterwards in its normal state: hidden once it is up.
                BeginInvoke(New MethodInvoker(AddressOf PokazUkryjApp))
            End If

            ' A stored password that cannot be decrypted leaves Haslo empty instead of aborting
            ' the whole configuration.
            Dim Szyfr As New Szyfrowanie
            Try
                Haslo = Szyfr.Decrypt(OdczytParam("Konfiguracja", "Pass", ""))
            Catch ex As Exception
                Haslo = ""
            End Try

            'Uruchamianie serwera TCP
            Dim KomunikacjaTCP As New EtDruk_Android_OpenDB.KomunikacjaTCP
            ' KomunikacjaTCP.Start runs on a separate thread, so the UI thread stays free. The
            ' timer started next is how this form notices a connected collector, by watching
            ' DaneKolektora.
            Dim ThreadTCP As New System.Threading.Thread(AddressOf KomunikacjaTCP.Start)
            ThreadTCP.Start()

            'Uruchamianie timera sprawdzającego kolektory
            TimerSprwTle.Start()
        Catch ex As Exception
            ' Any exception while reading the settings is reported, and both button panels are
            ' left disabled.
            MessageBox.Show("Wystąpił błąd podczas odczytu konfiguracji" & vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            BlokujBut()
        End Try
    End Sub
    ''' <summary>
    ''' Disables both button panels for the length of an operation. The long transfers call
    ''' Application.DoEvents, so without this a second click could start another exchange on the
    ''' same stream while the first is still waiting for replies.
    ''' </summary>
    Sub BlokujBut()
        Me.PanelPrzyciski.Enabled = False
        Me.PanelWew.Enabled = False
    End Sub
    Sub OdBlokujBut()
        Me.PanelPrzyciski.Enabled = True
        Me.PanelWew.Enabled = True
    End Sub
#Region "Połączenie z bazą danych"
    ''' <summary>
    ''' Builds and opens an ODBC connection from the settings, choosing among four connection modes.
    ''' On any failure it shows the error and returns Nothing, so callers must test for Nothing
    ''' instead of catching an exception.
    ''' </summary>
    Private Function DajPolaczenie() As OdbcConnection
        Dim Polaczenie As OdbcConnection = Nothing

        Try
            Dim Polcz As New OdbcConnection
            ' Seven seconds for opening the connection, the same value Wyslij uses as the command
            ' timeout.
            Polcz.ConnectionTimeout = 7
            Dim Szyfr As New Szyfrowanie
            ' In connection-string mode BazaDanych is the whole string, and its %%pass%
            ' placeholder is replaced by the decrypted "Hasło" setting. The password itself can
            ' therefore be kept in the separate encrypted setting.
            If OdczytParam("Konfiguracja", "Typ połączenia", "nic") = "Connection String" Then
                Polcz.ConnectionString = BazaDanych.Replace("%%pass%", Szyfr.Decrypt(OdczytParam("Konfiguracja", "Hasło", "")))
            ElseIf OdczytParam("Konfiguracja", "Autoryzacja", "nic") = "Połączenie zaufane" Then
                Dim RegKey As RegistryKey
                Dim VDriver As String = "", VDB As String = "", VServer As String = ""
                ' A trusted connection rebuilds a driver-specific string from the Database and
                ' Server values of the DSN under HKLM. A DSN that is not registered there stops
                ' with an error.
                RegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\ODBC\\ODBC.INI\\" + BazaDanych, False)
                If RegKey Is Nothing Then Throw New Exception("Brak podanego ODBC")
                VDB = RegKey.GetValue("Database")
                VServer = RegKey.GetValue("Server")
                Try
                    ' The Driver value is the path of the driver file, reduced here to an
                    ' upper-case file name. A missing value makes GetFileNameWithoutExtension
                    ' return Nothing, so ToUpper throws and the Catch turns it into the
                    ' unsupported-driver error.
                    VDriver = Path.GetFileNameWithoutExtension(RegKey.GetValue("Driver")).ToUpper
                Catch ex As Exception
                    Throw New Exception("Połączenie zaufane tylko dla Microsoft SQL Server 2005, 2008, 2012 i 2014")
                Finally
                    RegKey.Close()
                End Try
                ' The version-specific prefixes are tested before the bare "SQLNCLI" prefix,
                ' because that prefix would also match them. For example, a driver file
                ' "sqlncli11.dll" becomes "SQLNCLI11" and takes the second branch.
                If VDriver.StartsWith("SQLNCLI10") Then
                    Polcz.ConnectionString = "Driver={SQL Server Native Client 10.0};Server=" + VServer + ";Database=" + VDB + ";Trusted_Connection=yes;"
                ElseIf VDriver.StartsWith("SQLNCLI11") Then
                    Polcz.ConnectionString = "Driver={SQL Server Native Client 11.0};Server=" + VServer + ";Database=" + VDB + ";Trusted_Connection=yes;"
                ElseIf VDriver.StartsWith("SQLNCLI") Then
                    Polcz.ConnectionString = "Driver={SQL Native Client};Server=" + VServer + ";Database=" + VDB + ";Trusted_Connection=yes;"
                ElseIf VDriver.StartsWith("SQLSRV32") Then
                    Polcz.ConnectionString = "Driver={SQL Server};Server=" + VServer + ";Database=" + VDB + ";Trusted_Connection=yes;"
                Else
                    Throw New Exception("Połączenie zaufane tylko dla Microsoft SQL Server 2005, 2008, 2012 i 2014")
                End If
            ElseIf OdczytParam("Konfiguracja", "Autoryzacja", "nic") = "z konfiguracji ODBC" Then
                ' Here the DSN supplies every connection detail, including any credentials.
                Polcz.ConnectionString = "DSN=" + BazaDanych
            Else
                ' The fallback mode adds the user and the decrypted password from the settings to
                ' the DSN.
                Polcz.ConnectionString = "DSN=" + BazaDanych + ";Uid=" + OdczytParam("Konfiguracja", "Użytkownik", "") + ";Pwd=" + Szyfr.Decrypt(OdczytParam("Konfiguracja", "Hasło", ""))
            End If

            ' Only an opened connection is returned; Polaczenie stays Nothing if Open throws.
            Polcz.Open()
            Polaczenie = Polcz
        Catch ex As Exception
            MessageBox.Show("Błąd połączenia z bazą danych" + vbNewLine & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return Polaczenie
    End Function
    ''' <summary>
    ''' Sends products from the configured SQL query to the collector, and the query runs twice. A
    ''' first pass counts the rows and checks which columns exist. A second pass builds each
    ''' product, compares it with the local copy of the collector's data and sends only new or
    ''' changed rows. After that the copy file and the collector's database date are updated from
    ''' the same timestamp.
    ''' </summary>
    Public Sub Wyslij(ByVal TypTransm As TypTransmisji, ByVal JakieTow As JakieTowary)
        ' The buttons stay disabled until Pozamykaj runs, which happens on every exit path below.
        BlokujBut()
        Dim ZapytanieSQL As String = OdczytParam("Konfiguracja", "Zapytanie SQL", "")

        Dim Polaczenie As OdbcConnection = Nothing
        'Nawiązanie połączenia z bazą.
        Try
            LblRodzajTransm.Text = "Nawiązywanie połączenia z bazą"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            ' DajPolaczenie reports its own error, so a Nothing result only needs the UI reset
            ' here.
            Polaczenie = DajPolaczenie()
            If Polaczenie Is Nothing Then
                Me.OdBlokujBut()
                LblRodzajTransm.Text = ""
                ProgressBar1.Style = ProgressBarStyle.Blocks
                Return
            End If
            LblRodzajTransm.Text = ""
            ProgressBar1.Style = ProgressBarStyle.Blocks
        Catch ex As Exception
            Me.OdBlokujBut()
            Return
        End Try
        'Sprawdzenie połaczenia z kolektorem
        If StatusKolektora() = False Then
            ' The status request failed and has already shown its message; the database connection
            ' opened above is released before returning.
            Polaczenie.Close()
            Pozamykaj()
            Return
        End If
        LblRodzajTransm.Text = "Przygotowanie danych do wysłania"
        ProgressBar1.Style = ProgressBarStyle.Blocks

        ' LblIleTowarow was just refreshed by StatusKolektora. Clearing the collector first makes
        ' a full send add every product instead of updating existing ones.
        If TypTransm = TypTransmisji.Wszystko Then 'ostrzeżenie gdy wszystkie towary a w kolektorze są już towary
            If LblIleTowarow.Text <> "0" Then
                If MessageBox.Show("Wybrano wysłanie wszystkich towarów, a w kolektorze znajdują się już jakieś towary." + vbNewLine + "Czy chcesz usunąć z kolektora dotychczasowe towary, aby transmisja była szybsza?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    KasujBaze()
                End If
            End If
        End If

        'Odczytanie towarów z SQL
        Try
            ' Each flag records whether the result has a column with the matching lower-cased
            ' name. Only Kod, Nazwa and CenaDet are required. Every optional field is read below
            ' only when its flag is set, so Item is never asked for a missing column.
            Dim CzyEtdruk As Boolean = False '16.01.2023 zamiast KodKresk
            Dim CzyNazwa As Boolean = False
            Dim CzyCenaDet As Boolean = False
            Dim CzyCenaZak As Boolean = False
            Dim CzyStan As Boolean = False
            Dim CzyStawkaVat As Boolean = False 'nie wymagane
            Dim CzyJednostka As Boolean = False
            Dim CzyGrupa As Boolean = False
            Dim CzyProducent As Boolean = False
            Dim CzyPrzelicznik As Boolean = False 'nie wymagane
            Dim CzyJednostkaPrzelicz As Boolean = False 'nie wymagane
            Dim CzyDataZmiany As Boolean = False 'nie wymagane
            Dim CzyCKU As Boolean = False
            Dim CzyPLU As Boolean = False 'nie wymagane
            Dim CzySymbol As Boolean = False 'nie wymagane
            Dim CzyIndeks As Boolean = False 'nie wymagane
            Dim CzyId As Boolean = False

            Dim OdbcCommand As New OdbcCommand
            OdbcCommand.Connection = Polaczenie
            ' Both executions of this command get the same seven-second timeout.
            OdbcCommand.CommandTimeout = 7
            OdbcCommand.CommandText = ZapytanieSQL
            ' The first pass reads every row only to count it in i, which becomes the progress
            ' maximum. Column names are inspected on the first row alone.
            Dim OdbcDataReader As OdbcDataReader = OdbcCommand.ExecuteReader
            Dim i As Integer = 0
            If OdbcDataReader.HasRows Then
                i = 0
                Do While OdbcDataReader.Read
                    If i = 0 Then
                        For j = 0 To OdbcDataReader.FieldCount - 1 'Sprawdzenie, czy jest wymagane pole kod
                            ' Names are compared lower-cased, so "KOD", "Kod" and "kod" all match.
                            ' The later Item lookups use mixed-case names, and OdbcDataReader
                            ' falls back to a case-insensitive match when the exact case differs.
                            If OdbcDataReader.GetName(j).ToLower = "kod" Then CzyEtdruk = True
                            If OdbcDataReader.GetName(j).ToLower = "nazwa" Then CzyNazwa = True
                            If OdbcDataReader.GetName(j).ToLower = "cenadet" Then CzyCenaDet = True
                            If OdbcDataReader.GetName(j).ToLower = "cenazak" Then CzyCenaZak = True
                            If OdbcDataReader.GetName(j).ToLower = "stan" Then CzyStan = True
                            If OdbcDataReader.GetName(j).ToLower = "stawkavat" Then CzyStawkaVat = True
                            If OdbcDataReader.GetName(j).ToLower = "jednostka" Then CzyJednostka = True
                            If OdbcDataReader.GetName(j).ToLower = "grupa" Then CzyGrupa = True
                            If OdbcDataReader.GetName(j).ToLower = "producent" Then CzyProducent = True
                            If OdbcDataReader.GetName(j).ToLower = "przelicznik" Then CzyPrzelicznik = True
                            If OdbcDataReader.GetName(j).ToLower = "jednostkaprzelicz" Then CzyJednostkaPrzelicz = True
                            If OdbcDataReader.GetName(j).ToLower = "datazmiany" Then CzyDataZmiany = True
                            If OdbcDataReader.GetName(j).ToLower = "cku" Then CzyCKU = True
                            If OdbcDataReader.GetName(j).ToLower = "plu" Then CzyPLU = True
                            If OdbcDataReader.GetName(j).ToLower = "symbol" Then CzySymbol = True
                            If OdbcDataReader.GetName(j).ToLower = "indeks" Then CzyIndeks = True
                            If OdbcDataReader.GetName(j).ToLower = "id" Then CzyId = True
                        Next
                    End If
                    i += 1
                Loop
            Else
                MessageBox.Show("Brak danych do wysłania", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Polaczenie.Close()
                Pozamykaj()
                Return
            End If
            ' The reader is closed before the same command is executed again for the second pass.
            OdbcDataReader.Close()

            ' Reached when HasRows reported rows but Read returned none.
            If i = 0 Then
                Polaczenie.Close()
                Pozamykaj()
                MessageBox.Show("Brak towarów do wysłania.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' Kod is the key of the copy table, and Nazwa and CenaDet are treated as mandatory. If
            ' any of the three is missing the whole send stops, and the message lists each missing
            ' column.
            If CzyEtdruk = False Or CzyNazwa = False Or CzyCenaDet = False Then
                Polaczenie.Close()
                Pozamykaj()
                Dim Komunikat As String = "Brakuje w bazie danych obowiązkowego pola:"
                If CzyEtdruk = False Then Komunikat &= vbNewLine & " - Kod"
                If CzyNazwa = False Then Komunikat &= vbNewLine & " - Nazwa"
                If CzyCenaDet = False Then Komunikat &= vbNewLine & " - CenaDet"
                Komunikat &= vbNewLine & "Transmicja nie możliwa"
                MessageBox.Show(Komunikat, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Taken before any product is sent. The same timestamp heads the copy file and is sent
            ' to the collector as its database date. PobierzBazeZPliku later trusts the file only
            ' while the two still agree.
            Dim DataBazy As Date = Now

            Application.DoEvents()
            'Tworzysz tabelę dla kopii bazy
            Dim TabelaKopiiBazy As New DataTable
            TabelaKopiiBazy.Columns.Add("code", GetType(String))
            TabelaKopiiBazy.Columns.Add("name", GetType(String))
            TabelaKopiiBazy.Columns.Add("selling_price", GetType(Decimal))
            TabelaKopiiBazy.Columns.Add("purchase_price", GetType(Decimal))
            TabelaKopiiBazy.Columns.Add("stock", GetType(Decimal))
            TabelaKopiiBazy.Columns.Add("vat_rate", GetType(String))
            TabelaKopiiBazy.Columns.Add("unit", GetType(String))
            TabelaKopiiBazy.Columns.Add("group", GetType(String))
            TabelaKopiiBazy.Columns.Add("manufacturer", GetType(String))
            TabelaKopiiBazy.Columns.Add("conversion_unit", GetType(String))
            TabelaKopiiBazy.Columns.Add("conversion_factor", GetType(Decimal))
            TabelaKopiiBazy.Columns.Add("last_store_update", GetType(String))
            TabelaKopiiBazy.Columns.Add("cku", GetType(String))
            TabelaKopiiBazy.Columns.Add("plu", GetType(String))
            TabelaKopiiBazy.Columns.Add("symbol", GetType(String))
            TabelaKopiiBazy.Columns.Add("index", GetType(String))
            TabelaKopiiBazy.Columns.Add("id", GetType(String))
            'Ustawienie kolumn kluczy
            TabelaKopiiBazy.PrimaryKey = New DataColumn() {TabelaKopiiBazy.Columns.Item(0)}

            ' Change mode needs a copy of the collector's products. An empty collector has nothing
            ' to compare against, so the run becomes a full send. Otherwise the copy comes from
            ' the local file for this serial number when one exists, still checked against the
            ' collector's date, or else is streamed from the collector.
            If TypTransm = TypTransmisji.Zmiany Then
                If LblIleTowarow.Text = "0" Then
                    TypTransm = TypTransmisji.Wszystko
                Else
                    'Odczyt kopii bazy.
                    LblRodzajTransm.Text = "Sprawdzenie kopii bazy kolektora"
                    ProgressBar1.Style = ProgressBarStyle.Marquee
                    Application.DoEvents()
                    If IO.File.Exists(Path.GetDirectoryName(Windows.Forms.Application.LocalUserAppDataPath) & "\Baza " & Me.LblNumerSeryjny.Text & ".txt") Then
                        PobierzBazeZPliku(TabelaKopiiBazy)
                    Else
                        PobierzBazeZKolektora(TabelaKopiiBazy)
                    End If
                End If
            End If
            LblRodzajTransm.Text = "Sprawdzenie kopii bazy kolektora"
            ProgressBar1.Style = ProgressBarStyle.Blocks
            ' i, the row count from the first pass, is the progress maximum for the second pass.
            ProgressBar1.Maximum = i
            Application.DoEvents()
            ' The second pass over the same query now builds the products.
            OdbcDataReader = OdbcCommand.ExecuteReader
            If OdbcDataReader.HasRows = False Then
                MessageBox.Show("Brak danych do wysłania", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Polaczenie.Close()
                Pozamykaj()
                Return
            End If
            Dim TowNowych As Integer = 0, TowZaktualizowanych As Integer = 0
            Przerwij = False
            Dim TowNow As Integer = 0, TowZmienionych As Integer = 0
            Dim DataRow As DataRow = Nothing 'wyszukiwanie po kluczu
            Dim WyslacWiersz As Boolean = True 'przy zmianach wysyłamy tylko zmienione rekordy
            Dim WyslanoTowary As Boolean = False
            ' The loop stops at the end of the rows, or as soon as Przerwij is set. That happens
            ' on a reply error, when the user declines to continue, or when ZamknijApp runs during
            ' a DoEvents call.
            Do While OdbcDataReader.Read And Przerwij = False
                Dim Towar As New EtDruk_Android_OpenDB.EtDrukProduct
                ' CR and LF are removed from the code because it is the key of the copy table and
                ' is written inside one line of the copy file. Several text fields below go
                ' through UsunEnter for the same reason.
                Towar.code = OdbcDataReader.Item("Kod").ToString.Replace(vbCr, "").Replace(vbLf, "")
                Towar.name = UsunEnter(OdbcDataReader.Item("Nazwa").ToString)
                ' Each optional value is assigned only when its column exists and is not NULL, so
                ' a NULL leaves the product field at its default.
                If CzyCenaDet AndAlso OdbcDataReader.Item("CenaDet") IsNot DBNull.Value Then
                    Towar.selling_price = OdbcDataReader.Item("CenaDet")
                End If
                If CzyCenaZak AndAlso OdbcDataReader.Item("CenaZak") IsNot DBNull.Value Then
                    Towar.purchase_price = OdbcDataReader.Item("CenaZak")
                End If
                If CzyStan AndAlso OdbcDataReader.Item("Stan") IsNot DBNull.Value Then
                    Towar.stock = OdbcDataReader.Item("Stan")
                End If
                If CzyGrupa AndAlso OdbcDataReader.Item("Grupa") IsNot DBNull.Value Then
                    Towar.group = OdbcDataReader.Item("Grupa")
                End If
                If CzyJednostka AndAlso OdbcDataReader.Item("Jednostka") IsNot DBNull.Value Then
                    Towar.unit = UsunEnter(OdbcDataReader.Item("Jednostka"))
                End If
                If CzyPrzelicznik AndAlso OdbcDataReader.Item("Przelicznik") IsNot DBNull.Value Then
                    Towar.conversion_factor = OdbcDataReader.Item("Przelicznik")
                End If
                If CzyJednostkaPrzelicz AndAlso OdbcDataReader.Item("JednostkaPrzelicz") IsNot DBNull.Value Then
                    Towar.conversion_unit = UsunEnter(OdbcDataReader.Item("JednostkaPrzelicz"))
                End If
                If CzyProducent AndAlso OdbcDataReader.Item("Producent") IsNot DBNull.Value Then
                    Towar.manufacturer = UsunEnter(OdbcDataReader.Item("Producent"))
                End If
                If CzyCKU AndAlso OdbcDataReader.Item("CKU") IsNot DBNull.Value Then
                    Towar.cku = OdbcDataReader.Item("CKU")
                End If
                If CzyPLU AndAlso OdbcDataReader.Item("PLU") IsNot DBNull.Value Then
                    Towar.plu = OdbcDataReader.Item("PLU")
                End If
                If CzyStawkaVat AndAlso OdbcDataReader.Item("StawkaVAT") IsNot DBNull.Value Then
                    Towar.vat_rate = OdbcDataReader.Item("StawkaVAT")
                End If
                ' A string change date is passed on as is, and a DateTime is formatted with its
                ' time; any other type yields an empty string.
                If CzyDataZmiany AndAlso OdbcDataReader.Item("DataZmiany") IsNot DBNull.Value Then
                    If OdbcDataReader.Item("DataZmiany").GetType.ToString = "System.String" Then
                        Towar.last_store_update = OdbcDataReader.Item("DataZmiany")
                    ElseIf OdbcDataReader.Item("DataZmiany").GetType.ToString = "System.Date" Then
                        Towar.last_store_update = CDate(OdbcDataReader.Item("DataZmiany")).ToString("yyyy-MM-dd")
                    ElseIf OdbcDataReader.Item("DataZmiany").GetType.ToString = "System.DateTime" Then
                        Towar.last_store_update = CDate(OdbcDataReader.Item("DataZmiany")).ToString("yyyy-MM-dd HH:mm:ss")
                    Else
                        Towar.last_store_update = ""
                    End If
                End If
                If CzySymbol AndAlso OdbcDataReader.Item("Symbol") IsNot DBNull.Value Then
                    Towar.symbol = OdbcDataReader.Item("Symbol")
                End If
                If CzyIndeks AndAlso OdbcDataReader.Item("Indeks") IsNot DBNull.Value Then
                    Towar.index = OdbcDataReader.Item("Indeks")
                End If
                If CzyId AndAlso OdbcDataReader.Item("Id") IsNot DBNull.Value Then
                    Towar.id = OdbcDataReader.Item("Id")
                End If

                ' An unknown code is added to the copy and always sent. A known code is sent only
                ' if a compared field differs, and each field found different is written back into
                ' the copy so the copy matches what is sent.
                WyslacWiersz = True
                ' A code repeated within the query finds the row added by its first occurrence, so
                ' it is sent again only if it differs from that row.
                DataRow = TabelaKopiiBazy.Rows.Find(Towar.code)
                If DataRow Is Nothing Then
                    ' Missing strings are stored as empty strings, which is also how the copy file
                    ' stores them. Later ToString comparisons therefore see "" on both sides.
                    TabelaKopiiBazy.Rows.Add(Towar.code.ToString, Towar.name.ToString, Towar.selling_price, Towar.purchase_price, Towar.stock,
                              If(Towar.vat_rate Is Nothing, "", Towar.vat_rate.ToString), If(Towar.unit Is Nothing, "", Towar.unit.ToString), If(Towar.group Is Nothing, "", Towar.group.ToString),
                              If(Towar.manufacturer Is Nothing, "", Towar.manufacturer.ToString), If(Towar.conversion_unit Is Nothing, "", Towar.conversion_unit.ToString), Towar.conversion_factor,
                              If(Towar.last_store_update Is Nothing, "", Towar.last_store_update.ToString), If(Towar.cku Is Nothing, "", Towar.cku.ToString), If(Towar.plu Is Nothing, "", Towar.plu.ToString),
                              If(Towar.symbol Is Nothing, "", Towar.symbol.ToString), If(Towar.index Is Nothing, "", Towar.index.ToString), If(Towar.id Is Nothing, "", Towar.id.ToString))
                Else
                    ' For an existing code, no change is assumed until a comparison finds one. For
                    ' example, a product whose CenaDet went from 4.99 to 5.49 in the database
                    ' finds 4.99 in the copy, stores 5.49 there and is sent.
                    WyslacWiersz = False
                    If DataRow("selling_price") <> Towar.selling_price Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("selling_price") = Towar.selling_price
                        WyslacWiersz = True
                    End If
                    If DataRow("name").ToString <> Towar.name.ToString Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("name") = Towar.name.ToString
                        WyslacWiersz = True
                    End If
                    If DataRow("vat_rate").ToString <> If(Towar.vat_rate Is Nothing, "", Towar.vat_rate.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("vat_rate") = If(Towar.vat_rate Is Nothing, "", Towar.vat_rate.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("unit").ToString <> If(Towar.unit Is Nothing, "", Towar.unit.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("unit") = If(Towar.unit Is Nothing, "", Towar.unit.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("group").ToString <> If(Towar.group Is Nothing, "", Towar.group.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("group") = If(Towar.group Is Nothing, "", Towar.group.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("manufacturer").ToString <> If(Towar.manufacturer Is Nothing, "", Towar.manufacturer.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("manufacturer") = If(Towar.manufacturer Is Nothing, "", Towar.manufacturer.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("conversion_unit").ToString <> If(Towar.conversion_unit Is Nothing, "", Towar.conversion_unit.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("conversion_unit") = If(Towar.conversion_unit Is Nothing, "", Towar.conversion_unit.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("conversion_factor") <> Towar.conversion_factor Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("conversion_factor") = Towar.conversion_factor
                        WyslacWiersz = True
                    End If
                    If DataRow("cku").ToString <> If(Towar.cku Is Nothing, "", Towar.cku.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("cku") = If(Towar.cku Is Nothing, "", Towar.cku.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("plu").ToString <> If(Towar.plu Is Nothing, "", Towar.plu.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("plu") = If(Towar.plu Is Nothing, "", Towar.plu.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("symbol").ToString <> If(Towar.symbol Is Nothing, "", Towar.symbol.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("symbol") = If(Towar.symbol Is Nothing, "", Towar.symbol.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("index").ToString <> If(Towar.index Is Nothing, "", Towar.index.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("index") = If(Towar.index Is Nothing, "", Towar.index.ToString)
                        WyslacWiersz = True
                    End If
                    If DataRow("id").ToString <> If(Towar.id Is Nothing, "", Towar.id.ToString) Then
                        TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("id") = If(Towar.id Is Nothing, "", Towar.id.ToString)
                        WyslacWiersz = True
                    End If
                    ' Purchase price is compared only under the two broader sync options, and only
                    ' if nothing above already marked the row for sending. When an earlier field
                    ' differs, the row goes out anyway and this comparison is skipped.
                    If WyslacWiersz = False AndAlso (RadioSyncZmianyPozaStanem.Checked Or RadioSyncWszystZmiany.Checked) Then
                        If DataRow("purchase_price") <> Towar.purchase_price Then
                            TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("purchase_price") = Towar.purchase_price
                            WyslacWiersz = True
                        End If
                    End If
                    ' Stock and the change date count as changes only with the "wszystkie zmiany"
                    ' option. Under the other options, a change in stock alone is neither sent nor
                    ' written into the copy.
                    If WyslacWiersz = False AndAlso RadioSyncWszystZmiany.Checked Then
                        If DataRow("stock") <> Towar.stock Then
                            TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("stock") = Towar.stock
                            WyslacWiersz = True
                        End If
                        If DataRow("last_store_update").ToString <> If(Towar.last_store_update Is Nothing, "", Towar.last_store_update.ToString) Then
                            TabelaKopiiBazy.Rows(TabelaKopiiBazy.Rows.IndexOf(DataRow))("last_store_update") = If(Towar.last_store_update Is Nothing, "", Towar.last_store_update.ToString)
                            WyslacWiersz = True
                        End If
                    End If
                End If

                ' Replies are handled one step behind. Before writing this product, the loop waits
                ' for the reply to the previously sent one, so at most one product is in flight.
                ' The totals of added and updated products come from those replies.
                If WyslacWiersz Then
                    Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
                    Komenda.Command = "Product"
                    Komenda.Data = Towar
                    Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
                    Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
                    Dim DaneJSON As String = ""
                    Dim OdebraneDane(512) As Byte
                    Dim ZnalezionoOdp As Boolean = False
                    Dim KoniecTcp As Boolean = False
                    Dim LicznikTCP As Integer = 0
                    ' The wait ends when a recognised reply arrives, when Przerwij is set, or once
                    ' LicznikTCP reaches 400. For the first product sent TowZmienionych is still
                    ' 0, so the wait is skipped.
                    Do While TowZmienionych > 0 AndAlso LicznikTCP < 400 And Przerwij = False
                        OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                        If KoniecTcp Then
                            Try
                                ' Text that does not parse, or a reply to another command, clears
                                ' the collected text and the wait goes on. A Product reply with
                                ' unrecognised text also counts toward the 400 limit.
                                Dim DaneEtdrukProduct As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                                If DaneEtdrukProduct.Response = "Product" Then
                                    ' Added and Updated feed the two totals in the final message.
                                    ' A format error or an "Error:" reply stops the whole send.
                                    If DaneEtdrukProduct.Data.ToString.IndexOf("Added") >= 0 Then
                                        ZnalezionoOdp = True
                                        TowNowych += 1
                                        Exit Do
                                    ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Updated") >= 0 Then
                                        ZnalezionoOdp = True
                                        TowZaktualizowanych += 1
                                        Exit Do
                                    ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Incorect format") >= 0 Then
                                        ZnalezionoOdp = True
                                        MessageBox.Show("Nieprawidłowy format bazy danych.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Przerwij = True
                                        Exit Do
                                    ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Error:") >= 0 Then
                                        ZnalezionoOdp = True
                                        MessageBox.Show(DaneEtdrukProduct.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Przerwij = True
                                        Exit Do
                                    Else
                                        Thread.Sleep(1)
                                        LicznikTCP += 1
                                    End If
                                Else
                                    DaneJSON = ""
                                End If
                            Catch ex As Exception
                                DaneJSON = ""
                            End Try
                        End If
                    Loop
                    ' No recognised reply came for the previous product, so the user chooses
                    ' whether to go on. The message shows the product position and the number of
                    ' polls spent.
                    If TowZmienionych > 0 And ZnalezionoOdp = False Then
                        If MessageBox.Show("Utracono połączenie z kolektorem" + vbNewLine + "Czy kontynułować wysyłanie towarów " + TowNow.ToString + " / " + LicznikTCP.ToString, "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                            Przerwij = True
                        End If
                    End If
                    If Przerwij Then Exit Do
                    ' LiczTCPNoop is reset after this write, as it is after every other write to
                    ' StrumienTCP in this class.
                    StrumienTCP.Write(buffer, 0, buffer.Length)
                    LiczTCPNoop = 0
                    WyslanoTowary = True
                    ' TowZmienionych counts the products written to the stream. A non-zero value
                    ' is what turns on the reply wait for the next product and the final wait
                    ' after the loop.
                    TowZmienionych += 1
                End If

                ' TowNow counts every row processed, sent or not, and drives the progress bar.
                TowNow += 1
                ProgressBar1.Value = TowNow
                LblRodzajTransm.Text = IIf(TypTransm = TypTransmisji.Zmiany, "Sprawdzenie zmian i wysyłanie danych ", "Wysyłanie danych ") & TowNow & " / " & i
                Application.DoEvents()
            Loop
            'Odbiór pozostałej odpowiedzi
            If WyslanoTowary Then
                Dim LicznikTCP As Integer = 0
                Dim OdebraneDane(512) As Byte
                Dim DaneJSON As String = ""
                Dim ZnalezionoOdp As Boolean = False
                Dim KoniecTcp As Boolean = False
                Do While TowZmienionych > 0 AndAlso LicznikTCP < 400 And Przerwij = False
                    OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                    If KoniecTcp Then
                        Try
                            Dim DaneEtdrukProduct As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                            If DaneEtdrukProduct.Response = "Product" Then
                                If DaneEtdrukProduct.Data.ToString.IndexOf("Added") >= 0 Then
                                    ZnalezionoOdp = True
                                    TowNowych += 1
                                    Exit Do
                                ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Updated") >= 0 Then
                                    ZnalezionoOdp = True
                                    TowZaktualizowanych += 1
                                    Exit Do
                                ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Incorect format") >= 0 Then
                                    ZnalezionoOdp = True
                                    MessageBox.Show("Nieprawidłowy format bazy danych.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Przerwij = True
                                    Exit Do
                                ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Error:") >= 0 Then
                                    ZnalezionoOdp = True
                                    MessageBox.Show(DaneEtdrukProduct.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Przerwij = True
                                    Exit Do
                                Else
                                    Thread.Sleep(1)
                                    LicznikTCP += 1
                                End If
                            Else
                                DaneJSON = ""
                            End If
                        Catch ex As Exception
                            DaneJSON = ""
                        End Try
                    End If
                Loop
                If TowZmienionych > 0 And ZnalezionoOdp = False Then
                    If MessageBox.Show("Utracono połączenie z kolektorem" + vbNewLine + "Czy kontynułować wysyłanie towarów", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                        Przerwij = True
                    End If
                End If
            End If

            ' The copy is written even when the send was interrupted, with DataBazy as its first
            ' line.
            ZapiszBazeDoPliku(TabelaKopiiBazy, DataBazy)


            Me.BringToFront()
            Me.Activate()
            LblRodzajTransm.Text = "Wysyłanie danych - zakończone"
            ' The collector's database date is updated to DataBazy only when the send completed.
            ' Its reply is awaited like the others and decides which ending is added to the final
            ' message.
            If Przerwij = False Then
                Dim KomunikatDataBazy As String = "."
                If DataBazy <> Nothing Then
                    Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
                    Komenda.Command = "Product database date"
                    Komenda.Data = DataBazy.ToString("yyyy-MM-dd HH:mm:ss")
                    Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
                    Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
                    StrumienTCP.Write(buffer, 0, buffer.Length)
                    LiczTCPNoop = 0
                    Dim OdebraneDane(512) As Byte
                    Dim DaneJSON As String = ""
                    Dim KoniecTcp As Boolean = False
                    Dim PoprawneWyslanieDat As Boolean = False
                    Dim LicznikTCP = 0
                    'Sprawdzanie odpowiedzi
                    Do While LicznikTCP < 400
                        OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                        If KoniecTcp Then
                            Try
                                Dim DaneEtdrukProduct As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                                If DaneEtdrukProduct.Response = "Product database date" Then
                                    If DaneEtdrukProduct.Data.ToString.IndexOf("Success") >= 0 Then
                                        PoprawneWyslanieDat = True
                                        Exit Do
                                    ElseIf DaneEtdrukProduct.Data.ToString.IndexOf("Error:") >= 0 Then
                                        PoprawneWyslanieDat = True
                                        MessageBox.Show(DaneEtdrukProduct.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Przerwij = True
                                        Exit Do
                                    End If
                                End If
                            Catch ex As Exception
                                DaneJSON = ""
                            End Try
                        End If
                    Loop

                    If PoprawneWyslanieDat Then
                        KomunikatDataBazy = ", data bazy danych w kolektorze zaktualizowana."
                    Else
                        KomunikatDataBazy = ", ale nie potwierdzono aktualizacji daty bazy danych w kolektorze."
                    End If
                End If
                ' Refreshes the labels, so the product count and database date shown match the
                ' collector after the transfer.
                StatusKolektora()
                MessageBox.Show("Transmisja zakończona pomyślnie" & KomunikatDataBazy & vbNewLine & "Liczba towarów dodanych: " & TowNowych & vbNewLine & "Liczba towarów zaktualizowanych: " & TowZaktualizowanych, "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ProgressBar1.Value = 0
            LblRodzajTransm.Text = ""


            ' Reader and connection are closed separately and any close error is ignored, so a
            ' failure in one still lets the other close.
            Try
                OdbcDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                Polaczenie.Close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any exception in the transfer closes the connection and reports the message;
            ' Pozamykaj below still re-enables the buttons.
            Polaczenie.Close()
            MessageBox.Show("Wystąpił błąd podczas wysyłania danych z bazy do kolektora" & vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Pozamykaj()
    End Sub

    ''' <summary>
    ''' Rebuilds the copy table from the collector itself. It sends a Send/ProductStream request,
    ''' then reads a stream of frames, each a JSON reply ending in the bytes of BufTail. One table
    ''' row is added per product until a Stop frame arrives or the stream goes quiet.
    ''' </summary>
    Private Sub PobierzBazeZKolektora(ByRef TabelaKopiiBazy As DataTable)
        Try
            Dim Rekord As Integer = 0
            Dim IleTowarow As Integer = 0
            Try
                ' LblIleTowarow is converted implicitly. A label such as "---" fails to convert,
                ' leaving IleTowarow at 0 and the progress bar unused.
                IleTowarow = LblIleTowarow.Text
            Catch ex As Exception
            End Try
            If IleTowarow > 0 Then
                ProgressBar1.Maximum = IleTowarow
                ProgressBar1.Style = ProgressBarStyle.Blocks
            End If

            Dim LicznikTCP As Integer = 0
            Dim ileBajtow = 0
            Dim DaneZAcK As Boolean = False
            Dim Zakonczono As Boolean = False
            Dim Komenda As New EtDrukCommand
            Komenda.Command = "Send"
            Komenda.Data = "ProductStream"
            Dim bufor(512) As Byte
            Dim buforKolektor(4096) As Byte
            Dim StartIndex As Integer = 0
            Dim PozEtx As Integer = -1
            Dim DlugKompletnejLini As Integer = 0
            Dim BufTail() As Byte = {125, 125, 3} '}}<ETX> (znaki od końca zapytania JSON) - prawidłowe zakończenie zapytania od kolektora
            ' Bytes already waiting, such as a late reply to an earlier command, are read once and
            ' discarded, so they are not parsed as part of the product stream.
            If StrumienTCP.DataAvailable Then StrumienTCP.Read(buforKolektor, 0, buforKolektor.Length) 'czyszczenie bufora
            Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
            StrumienTCP.Write(buffer, 0, buffer.Length)
            LiczTCPNoop = 0
            ' LicznikTCP counts idle 5 ms polls and is reset whenever data arrives. The collector
            ' may therefore send for as long as it needs, but 400 quiet polls in a row, about 2
            ' seconds, end the download with a timeout message.
            Do While LicznikTCP < 400 And Zakonczono = False
                ileBajtow = 0
                Do While StrumienTCP.DataAvailable
                    If LiczTCPNoop > 0 Then LiczTCPNoop = 0
                    If LicznikTCP > 0 Then LicznikTCP = 0
                    ileBajtow = StrumienTCP.Read(bufor, 0, bufor.Length)
                    ' Each read is appended after the DlugKompletnejLini bytes already held, and
                    ' the whole 513-byte read buffer is copied. The held bytes plus 513 must fit
                    ' in the 4097-byte buffer, so an unfinished frame longer than 3584 bytes makes
                    ' CopyTo throw into the outer Catch.
                    bufor.CopyTo(buforKolektor, DlugKompletnejLini)
                    DlugKompletnejLini += ileBajtow
                    ' PozEtx is the position of ETX (byte 3) relative to StartIndex, the first
                    ' byte not yet consumed.
                    PozEtx = buforKolektor.AsSpan(StartIndex, DlugKompletnejLini - StartIndex).IndexOf(CType(3, [Byte]))
                    ' A frame is taken only when its ETX lies beyond offset 32 and is preceded by
                    ' the two closing braces. For example, with StartIndex 0 and ETX at 120, the
                    ' bytes at 118 to 120 are checked against BufTail and bytes 0 to 119 are
                    ' parsed.
                    Do While PozEtx > 32 AndAlso buforKolektor.Skip(StartIndex + PozEtx - 2).Take(3).SequenceEqual(BufTail) '32 (długość JSON z kodem kreskowym 13 z elementu stream
                        Try
                            Dim DanaEtdrukProduct As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(buforKolektor.AsSpan(StartIndex, PozEtx), JsonOptions)

                            ' Frames that arrive before the {"Action":"Start"} acknowledgement are
                            ' ignored, so leftovers from earlier exchanges are not turned into
                            ' products.
                            If DaneZAcK Then 'jest właściwe połączenie z serwerem (otrzymało Action Start)
                                If DanaEtdrukProduct.Data.ToString.StartsWith("{""Action"":""Stop""") Then 'Odbieranie produktów przerwane
                                    Zakonczono = True
                                Else
                                    Try
                                        ' A product that fails to parse is skipped without a
                                        ' message. So is one whose code is already in the table,
                                        ' because the primary key makes Rows.Add throw.
                                        Dim towar As EtDrukProduct = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukProduct)(DanaEtdrukProduct.Data.ToString, JsonOptions)

                                        TabelaKopiiBazy.Rows.Add(towar.code.ToString, towar.name.ToString, towar.selling_price, towar.purchase_price, towar.stock,
                                                                 If(towar.vat_rate Is Nothing, "", towar.vat_rate.ToString), If(towar.unit Is Nothing, "", towar.unit.ToString), If(towar.group Is Nothing, "", towar.group.ToString),
                                                                 If(towar.manufacturer Is Nothing, "", towar.manufacturer.ToString), If(towar.conversion_unit Is Nothing, "", towar.conversion_unit.ToString), towar.conversion_factor,
                                                                 If(towar.last_store_update Is Nothing, "", towar.last_store_update.ToString), If(towar.cku Is Nothing, "", towar.cku.ToString), If(towar.plu Is Nothing, "", towar.plu.ToString),
                                                                 If(towar.symbol Is Nothing, "", towar.symbol.ToString), If(towar.index Is Nothing, "", towar.index.ToString), If(towar.id Is Nothing, "", towar.id.ToString))
                                        ' The UI is refreshed only when Rekord is a multiple of
                                        ' ten, before it is incremented, so at records 0, 10, 20
                                        ' and so on.
                                        If IleTowarow > 0 AndAlso (Rekord Mod 10) = 0 Then
                                            ProgressBar1.Value = Rekord
                                            LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora " & Rekord & " / " & IleTowarow
                                            Application.DoEvents()
                                        End If
                                        Rekord += 1
                                    Catch ex As Exception
                                    End Try
                                End If
                            Else
                                If DanaEtdrukProduct.Data.ToString = "{""Action"":""Start""}" Then DaneZAcK = True 'Potwierdzenie nawiązania połączenia
                            End If
                        Catch ex As Exception
                        End Try
                        ' Moves past the consumed frame and its ETX to look for another complete
                        ' frame in the same buffer.
                        StartIndex += PozEtx + 1
                        PozEtx = buforKolektor.AsSpan(StartIndex, DlugKompletnejLini - StartIndex).IndexOf(CType(3, [Byte]))
                    Loop

                    ' The unconsumed tail, normally the start of a frame still being received, is
                    ' moved to the front so the next read is appended after it.
                    If DlugKompletnejLini > StartIndex Then
                        Array.Copy(buforKolektor, StartIndex, buforKolektor, 0, DlugKompletnejLini - StartIndex)
                    End If
                    DlugKompletnejLini -= StartIndex
                    StartIndex = 0
                Loop
                Thread.Sleep(5)
                LicznikTCP += 1
            Loop
            If LicznikTCP >= 400 Then MessageBox.Show("Kolektor przestał odpowiadać.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            ' Any exception here raises RozlaczKolektor, the same flag the disconnect button sets.
            RozlaczKolektor = True
            MessageBox.Show("Błąd komunikacji z kolektorem" + vbNewLine + "Połączenie zostało zakończone" + vbNewLine + ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the copy table to "Baza &lt;serial&gt;.txt" in the parent folder of
    ''' LocalUserAppDataPath. The first line holds DataBazy as yyyy-MM-dd HH:mm:ss, then each row is
    ''' one tab-separated line in table column order. FileMode.Create replaces any earlier file for
    ''' the same serial number.
    ''' </summary>
    Private Sub ZapiszBazeDoPliku(ByRef TabelaKopiiBazy As DataTable, ByVal DataBazy As Date)
        Dim DaneSQL As FileStream = Nothing
        Try
            DaneSQL = IO.File.Open(Path.GetDirectoryName(Windows.Forms.Application.LocalUserAppDataPath) & "\Baza " & Me.LblNumerSeryjny.Text & ".txt", FileMode.Create,
                IO.FileAccess.Write, IO.FileShare.Read)
        Catch ex As Exception
            MessageBox.Show("Nie udało się utworzyć pliku z kopią bazy danych kolektora" & vbNewLine & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        Try
            Dim Rekord As Integer = 0
            Dim IleTowarow As Integer = TabelaKopiiBazy.Rows.Count
            ProgressBar1.Maximum = IleTowarow
            ProgressBar1.Style = ProgressBarStyle.Blocks
            'Utworzenie pliku kopii bazy
            Dim BufferDB As Byte() = System.Text.Encoding.UTF8.GetBytes(DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf)
            DaneSQL.Write(BufferDB, 0, BufferDB.Length)
            For Each row As DataRow In TabelaKopiiBazy.Rows
                Dim DaneLiniaPliku As New System.Text.StringBuilder()
                Dim JestJuzPole As Boolean = False
                ' Fields are joined with tabs and DBNull becomes an empty field, so a row with no
                ' tabs inside its values gives 17 fields. This is why Wyslij strips line breaks
                ' and tabs from the code and from several text fields.
                For Each Pole In row.ItemArray
                    If JestJuzPole Then DaneLiniaPliku.Append(vbTab)
                    If Not JestJuzPole Then JestJuzPole = True
                    If Pole IsNot Nothing AndAlso Pole.GetType.FullName <> "System.DBNull" Then
                        DaneLiniaPliku.Append(Pole.ToString)
                    End If
                Next
                Dim BufferDBLinia As Byte() = System.Text.Encoding.UTF8.GetBytes(DaneLiniaPliku.ToString & vbCrLf)
                DaneSQL.Write(BufferDBLinia, 0, BufferDBLinia.Length)

                Rekord += 1
                ' The label is refreshed every tenth row; the final count is shown after the loop.
                If (Rekord Mod 10) = 0 Then
                    ProgressBar1.Value = Rekord
                    LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & Rekord & " / " & IleTowarow
                    Application.DoEvents()
                End If
            Next
            ProgressBar1.Value = ProgressBar1.Maximum
            LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & IleTowarow & " / " & IleTowarow
            Application.DoEvents()

            DaneSQL.Close()
        Catch ex As Exception
            Try
                DaneSQL.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas zapisu pliku z kopią bazy danych kolektora" & vbNewLine & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the copy table from the file written by ZapiszBazeDoPliku, but only while the file's
    ''' first line still equals the database date reported by the collector. Any mismatch closes the
    ''' file and falls back to PobierzBazeZKolektora.
    ''' </summary>
    Private Sub PobierzBazeZPliku(ByRef TabelaKopiiBazy As DataTable)
        Dim DaneSQL As StreamReader = Nothing
        Try
            DaneSQL = IO.File.OpenText(Path.GetDirectoryName(Windows.Forms.Application.LocalUserAppDataPath) & "\Baza " & Me.LblNumerSeryjny.Text & ".txt")
        Catch ex As Exception
            MessageBox.Show("Nie udało się otworzyć pliku z kopią bazy danych kolektora" & vbNewLine & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        Try
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Dim Rekord As Integer = 0
            'Sprawdzenie daty bazy
            If DaneSQL.EndOfStream = False Then
                Dim DataBazyPC As String = DaneSQL.ReadLine()
                ' When the collector reports a 10-character date, that label must equal the whole
                ' trimmed first line of the file; otherwise the full labels are compared. A file
                ' headed with date and time therefore matches only a label carrying the same date
                ' and time.
                If LblDataBazyDanychKolekt.Text.Length = 10 And DataBazyPC.Trim.Length >= 10 Then 'Dla kompatybilności z kolektorem 1.7
                    If DataBazyPC.Trim = LblDataBazyDanychKolekt.Text.Trim.Substring(0, 10) Then
                        'OK
                    Else
                        'Inne, nie można rzytać z pliku, przechodzimy do połączenia z kolektorem
                        DaneSQL.Close()
                        PobierzBazeZKolektora(TabelaKopiiBazy)
                        Return
                    End If
                Else
                    If DataBazyPC.Trim = LblDataBazyDanychKolekt.Text.Trim Then
                        'OK
                    Else
                        'Inne, nie można rzytać z pliku, przechodzimy do połączenia z kolektorem
                        DaneSQL.Close()
                        PobierzBazeZKolektora(TabelaKopiiBazy)
                        Return
                    End If
                End If
            End If
            'Odczyt pliku
            Do While DaneSQL.EndOfStream = False
                ' Each line is split on tabs and added by position, so the table's column order
                ' must match the order ZapiszBazeDoPliku wrote. A duplicate code in the file makes
                ' Rows.Add throw, which ends the read through the Catch with the rows read so far
                ' kept.
                Dim tablica() As String = DaneSQL.ReadLine.Split(vbTab)
                TabelaKopiiBazy.Rows.Add(tablica)
                Rekord += 1
                If (Rekord Mod 10) = 0 Then
                    LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora z pliku " & Rekord
                    Application.DoEvents()
                End If
            Loop
            DaneSQL.Close()
            LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora z pliku zakończony"
            ProgressBar1.Style = ProgressBarStyle.Blocks
            ProgressBar1.Value = ProgressBar1.Maximum
            Application.DoEvents()
        Catch ex As Exception
            Try
                DaneSQL.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas odczytu pliku z kopią bazy danych kolektora" & vbNewLine & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Common exit for Wyslij: clears the progress and the status text and re-enables the buttons
    ''' disabled by BlokujBut.
    ''' </summary>
    Private Sub Pozamykaj()
        ProgressBar1.Value = 0
        LblRodzajTransm.Text = ""
        OdBlokujBut()
    End Sub
#End Region

#Region "Buttony"
    Private Sub ButWyslijZmiany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWyslijZmiany.Click
        Me.Wyslij(TypTransmisji.Zmiany, JakieTowary.WgKonfiguracji)
    End Sub
    Private Sub ButWyslijWszystko_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWyslijWszystko.Click
        Me.Wyslij(TypTransmisji.Wszystko, JakieTowary.Wszystko)
    End Sub
    Private Sub ButWyslijAktywne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Wyslij(TypTransmisji.Wszystko, JakieTowary.TylkoWysylajNaUrz)
    End Sub
    ''' <summary>
    ''' The status call first refreshes LblIleTowarow, so the confirmation shows the collector's
    ''' current product count.
    ''' </summary>
    Private Sub ButKasujBaze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKasujBaze.Click
        BlokujBut()
        If StatusKolektora() = False Then
            OdBlokujBut()
            Return
        End If
        If MessageBox.Show("Czy na pewno chcesz skasować bazę danych towarów z pamięci kolektora?" & vbNewLine & "Liczba towarów: " & LblIleTowarow.Text, "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            KasujBaze()
        End If

        OdBlokujBut()
    End Sub
    ''' <summary>
    ''' Clears the collector's products, then sets its database date to "(brak)", with each step
    ''' awaiting its own reply. The second step runs only after the first returned a reply, success
    ''' or error. The saved copy file then no longer matches the collector's date.
    ''' </summary>
    Private Sub KasujBaze()
        Try
            'Kasowanie bazy towarów'
            Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
            Komenda.Command = "Clear database"
            Komenda.Data = "Products"
            Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
            StrumienTCP.Write(buffer, 0, buffer.Length)
            LiczTCPNoop = 0
            Dim DaneJSON As String = ""
            Dim OdebraneDane(512) As Byte
            ' Set when a reply to this command arrived, success or error; False after the loop
            ' means the wait timed out.
            Dim TrwaKasowanie As Boolean = False
            Dim KoniecTcp As Boolean = False
            Dim LicznikTCP = 0
            Do While LicznikTCP < 400
                OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                If KoniecTcp Then
                    Try
                        Dim DaneEtdrukDocs As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                        ' Replies to other commands are dropped and the wait continues.
                        If DaneEtdrukDocs.Response = "Clear database" Then
                            If DaneEtdrukDocs.Data.ToString.IndexOf("Success") >= 0 Then
                                TrwaKasowanie = True
                                Exit Do
                            ElseIf DaneEtdrukDocs.Data.ToString.IndexOf("Error:") >= 0 Then
                                TrwaKasowanie = True
                                MessageBox.Show(DaneEtdrukDocs.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Przerwij = True
                                Exit Do
                            End If
                        Else
                            DaneJSON = ""
                        End If
                    Catch ex As Exception
                        DaneJSON = ""
                    End Try
                End If
            Loop

            If TrwaKasowanie = False Then
                MessageBox.Show("Utracono połączenie z kolektorem" + vbNewLine + "Kolektor nie odpowiedział na żądanie.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            'Kasowanie daty bazy towarów'
            DaneJSON = ""
            ' The date is reset only when the clear request got a reply.
            If TrwaKasowanie Then
                Komenda = New EtDruk_Android_OpenDB.EtDrukCommand
                Komenda.Command = "Product database date"
                Komenda.Data = "(brak)"
                ZapytanieJSON = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)

                buffer = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
                StrumienTCP.Write(buffer, 0, buffer.Length)
                LiczTCPNoop = 0
                TrwaKasowanie = False
                KoniecTcp = False
                LicznikTCP = 0
                Do While LicznikTCP < 400
                    OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                    If KoniecTcp Then
                        Try
                            Dim DaneEtdrukJson As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                            If DaneEtdrukJson.Response = "Product database date" Then
                                If DaneEtdrukJson.Data.ToString.IndexOf("Success") >= 0 Then
                                    TrwaKasowanie = True
                                    Exit Do
                                ElseIf DaneEtdrukJson.Data.ToString.IndexOf("Error:") >= 0 Then
                                    TrwaKasowanie = True
                                    MessageBox.Show(DaneEtdrukJson.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Przerwij = True
                                    Exit Do
                                End If
                            Else
                                DaneJSON = ""
                            End If
                        Catch ex As Exception
                            DaneJSON = ""
                        End Try
                    End If
                Loop

                ' Refreshes the labels so the zero product count and the new date are shown.
                If TrwaKasowanie Then
                    StatusKolektora()
                Else
                    MessageBox.Show("Utracono połączenie z kolektorem" + vbNewLine + "Kolektor nie odpowiedział na żądanie.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            RozlaczKolektor = True
            MessageBox.Show("Błąd komunikacji z kolektorem" + vbNewLine + "Połączenie zostało zakończone" + vbNewLine + ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' The status call first refreshes LblIleDokumentow, so the confirmation shows the current
    ''' document count.
    ''' </summary>
    Private Sub ButKasujDokumenty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKasujDokumenty.Click
        BlokujBut()
        If StatusKolektora() = False Then
            OdBlokujBut()
            Return
        End If
        If MessageBox.Show("Czy na pewno chcesz skasować dokumenty w pamięci kolektora?" & vbNewLine & "Liczba dokumentów: " & LblIleDokumentow.Text, "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            KasujDokumenty(True)
        End If
        OdBlokujBut()
    End Sub
    ''' <summary>
    ''' Asks the collector to delete its documents and waits for the reply. WyswietlajKomunikaty
    ''' controls only the success message; timeout and error messages always appear. Odbierz calls
    ''' it with False after saving the documents to disk.
    ''' </summary>
    Private Sub KasujDokumenty(ByVal WyswietlajKomunikaty As Boolean)
        Try
            Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
            Komenda.Command = "Clear database"
            Komenda.Data = "Documents"
            Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
            StrumienTCP.Write(buffer, 0, buffer.Length)
            LiczTCPNoop = 0

            Dim DaneJSON As String = ""
            Dim OdebraneDane(512) As Byte
            Dim TrwaKasowanie As Boolean = False
            Dim KoniecTcp As Boolean = False
            Dim LicznikTCP As Integer = 0
            Do While LicznikTCP < 400
                OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                If KoniecTcp Then
                    Try
                        Dim DaneEtdrukDocs As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                        If DaneEtdrukDocs.Response = "Clear database" Then
                            If DaneEtdrukDocs.Data.ToString.IndexOf("Success") >= 0 Then
                                TrwaKasowanie = True
                                Exit Do
                            ElseIf DaneEtdrukDocs.Data.ToString.IndexOf("Error:") >= 0 Then
                                TrwaKasowanie = True
                                MessageBox.Show(DaneEtdrukDocs.Data.ToString, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Przerwij = True
                                Exit Do
                            End If
                        Else
                            DaneJSON = ""
                        End If
                    Catch ex As Exception
                        DaneJSON = ""
                    End Try
                End If
            Loop

            If TrwaKasowanie Then
                ' Refreshes the labels so the document count reflects the deletion.
                StatusKolektora()
                If WyswietlajKomunikaty Then MessageBox.Show("Kasowanie zakończone powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Utracono połączenie z kolektorem" + vbNewLine + "Kolektor nie odpowiedział na żądanie.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            RozlaczKolektor = True
            MessageBox.Show("Błąd komunikacji z kolektorem" + vbNewLine + "Połączenie zostało zakończone" + vbNewLine + ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub ButStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButStatus.Click
        BlokujBut()
        StatusKolektora()
        OdBlokujBut()
    End Sub
    Private Sub WyslijPlikiEdi()
    End Sub


    ''' <summary>
    ''' Parses one text line holding Kod{code} and Ilosc{quantity} and merges it into PozycjeEdi.
    ''' Codes longer than 13 characters go to ZaDlugieKody. A code already listed has its quantity
    ''' summed and its LiniaTxt rebuilt, and a new code is appended as a PozEdi. At most one
    ''' position is added to PozycjeEdi per line.
    ''' </summary>
    Private Sub DodajPozycjeEdi(ByVal TrescLini As String, ByRef PozycjeEdi As ArrayList, ByRef ZaDlugieKody As System.Text.StringBuilder)
        ' Example: "Kod{5901}Ilosc{2,5}" splits on "}" into "Kod{5901", "Ilosc{2,5" and "", and
        ' each piece split on "{" gives a field name and its value. Names are matched
        ' case-insensitively.
        Dim Pozycje() As String = TrescLini.Split("}"c)
        Dim Kod As String = "", Ilosc As String = ""
        For Each Pozycja As String In Pozycje
            Dim tbl() As String = Pozycja.Split("{"c)
            If tbl(0).ToLower = "kod" Then Kod = tbl(1)
            If tbl(0).ToLower = "ilosc" Then Ilosc = tbl(1)
            ' Acts as soon as both values are known, whatever the order of the two fields in the
            ' line.
            If Kod <> "" AndAlso Ilosc <> "" Then
                If Kod.Length > 13 Then
                    ZaDlugieKody.AppendLine(Kod & ", ilość: " & Ilosc)
                Else
                    Dim Jest As Boolean = False
                    For i As Integer = 0 To PozycjeEdi.Count - 1
                        If CType(PozycjeEdi.Item(i), PozEdi).Kod = Kod Then
                            ' Both separators are mapped to the culture's decimal separator before
                            ' CDec, so adding "2,5" or "2.5" to an existing quantity of 1 gives
                            ' 3.5 either way.
                            CType(PozycjeEdi.Item(i), PozEdi).Ilosc += CDec(Ilosc.Replace(",", SeparatorDziesietny).Replace(".", SeparatorDziesietny))
                            CType(PozycjeEdi.Item(i), PozEdi).LiniaTxt = Txt(CType(PozycjeEdi.Item(i), PozEdi).Kod, 13) & NumA(CType(PozycjeEdi.Item(i), PozEdi).Ilosc, 8) & "B"
                            Jest = True
                            Exit For
                        End If
                    Next
                    If Jest Then Exit Sub

                    Dim Poz As New PozEdi
                    Poz.Kod = Kod
                    Poz.Ilosc = CDec(Ilosc.Replace(",", SeparatorDziesietny).Replace(".", SeparatorDziesietny))
                    Poz.LiniaTxt = Txt(Kod, 13) & NumA(Poz.Ilosc, 8) & "B"
                    PozycjeEdi.Add(Poz)
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reports whether the text contains any of the nine Polish diacritic letters. The text is
    ''' upper-cased first, so lower-case letters count too.
    ''' </summary>
    Private Function CzyStandardZnakowWindows(ByVal Tresc As String) As Boolean
        CzyStandardZnakowWindows = False
        Tresc = Tresc.ToUpper
        If Tresc.Contains("Ą") Then
            Return True
        ElseIf Tresc.Contains("Ć") Then
            Return True
        ElseIf Tresc.Contains("Ę") Then
            Return True
        ElseIf Tresc.Contains("Ł") Then
            Return True
        ElseIf Tresc.Contains("Ń") Then
            Return True
        ElseIf Tresc.Contains("Ó") Then
            Return True
        ElseIf Tresc.Contains("Ś") Then
            Return True
        ElseIf Tresc.Contains("Ź") Then
            Return True
        ElseIf Tresc.Contains("Ż") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks a multi-line response split on CR, skipping the marker line "OK-SEND-TRA-EX3" and
    ''' empty lines. Every other line must start with its 1-based position followed by a colon, and
    ''' the three characters after the colon are added to ListaUzywNrEDI as a number. It returns
    ''' False on the first gap or unparsable line, and True otherwise, including for text with no
    ''' numbered lines.
    ''' </summary>
    Public Function SprawdzOdczytEDI(ByVal Tresc As String, ByRef ListaUzywNrEDI As ArrayList) As Boolean
        SprawdzOdczytEDI = True
        Dim Linie() As String = Tresc.Split(ControlChars.Cr)
        Try
            Dim IdxKoncaDok As Integer = 0
            For Each Linia As String In Linie
                If Linia <> "OK-SEND-TRA-EX3" And Linia <> "" Then
                    ' Example: "2:007ABC" as the second numbered line adds 7, while the same line
                    ' in third place returns False. Numbers already added stay in the list.
                    Dim Tablica() As String = Linia.Split({":"c}, 2)
                    IdxKoncaDok += 1
                    If IdxKoncaDok <> CInt(Tablica(0)) Then
                        Return False
                    Else
                        Dim NrDok As Integer = CInt(Tablica(1).Substring(0, 3))
                        ListaUzywNrEDI.Add(NrDok)
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sends a Status request carrying the program version and waits for the first reply whose Data
    ''' parses as device information. On success it stores that in DaneKolektora, refreshes the
    ''' labels and returns True. A timeout shows a message and returns False, and a stream exception
    ''' also raises RozlaczKolektor.
    ''' </summary>
    Private Function StatusKolektora() As Boolean
        StatusKolektora = False


        Try
            Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
            Komenda.Command = "Status"
            Komenda.Data = "EtDruk ver." + Application.ProductVersion
            Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
            StrumienTCP.Write(buffer, 0, buffer.Length)
            LiczTCPNoop = 0
            Dim DaneJSON As String = ""
            Dim OdebraneDane(512) As Byte
            Dim OdpwStatusu As Boolean = False
            Dim KoniecTcp As Boolean = False
            Dim LicznikTCP As Integer = 0
            Do While LicznikTCP < 400
                OdbierzDaneTCP(OdebraneDane, DaneJSON, KoniecTcp, LicznikTCP)

                If KoniecTcp Then
                    Try
                        Dim DaneEtdrukJSON As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
                        ' A reply that does not parse clears DaneKolektora along with the
                        ' collected text. The next timer tick then shows the collector as
                        ' disconnected, unless a later reply restores it.
                        DaneKolektora = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukConnectedDivice)(DaneEtdrukJSON.Data.ToString, JsonOptions)
                        AktualizujWyswietlDaneKolaktora()
                        OdpwStatusu = True
                        StatusKolektora = True
                        Exit Do
                    Catch ex As Exception
                        DaneJSON = ""
                        DaneKolektora = Nothing
                    End Try
                End If
            Loop

            If OdpwStatusu = False Then
                MessageBox.Show("Kolektor nie odpowiedział na żądanie statusu.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            RozlaczKolektor = True
            MessageBox.Show("Błąd komunikacji z kolektorem" + vbNewLine + "Połączenie zostało zakończone" + vbNewLine + ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Documents are received first without messages, then changed products are sent.
    ''' </summary>
    Private Sub ButSynchronizuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSynchronizuj.Click
        Odbierz(False)
        Wyslij(TypTransmisji.Zmiany, JakieTowary.WgKonfiguracji)
    End Sub
    Private Sub ButOdbierz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOdbierz.Click
        Odbierz(True)
    End Sub
    ''' <summary>
    ''' Receives all documents from the collector. It makes sure the output folder exists, refreshes
    ''' the status and requests every document in one response. The documents are saved through
    ''' PrzetworzOdczyt, then deleted on the collector either automatically or after asking,
    ''' according to KasujBezPytania.
    ''' </summary>
    Private Sub Odbierz(ByVal WyswietlajKomunikaty As Boolean)
        If IO.Directory.Exists(KatalogNaPliki) = False Then
            Try
                IO.Directory.CreateDirectory(KatalogNaPliki)
            Catch ex As Exception
                MessageBox.Show("Katalog dla pliki odczytane z kolektora nie istnieje:" & vbNewLine & KatalogNaPliki & vbNewLine & "i nie można go utworzyć", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
        End If

        If StatusKolektora() = False Then Return

        ' Uses the document count reported by the status call just made; with none, only the
        ' optional message is shown.
        If CDbl(LblIleDokumentow.Text) = 0 Then
            If WyswietlajKomunikaty Then MessageBox.Show("Brak dokumentów do odczytu w pamięci kolektora.", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Try
                Dim Komenda As New EtDruk_Android_OpenDB.EtDrukCommand
                Komenda.Command = "Send"
                Komenda.Data = "Documents"
                Dim ZapytanieJSON As String = JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions)
                Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(ZapytanieJSON)
                StrumienTCP.Write(buffer, 0, buffer.Length)
                LiczTCPNoop = 0

                Dim DaneJSON As New System.Text.StringBuilder
                Dim OdebraneDane(512) As Byte
                Dim OdpwStatusu As Boolean = False
                Dim LicznikTCP As Integer = 0
                Dim ileBajtow As Integer = 0
                ' LicznikTCP is not reset when data arrives, so the reply must finish within 400
                ' idle polls of 5 ms, about 2 seconds of silence in total. Polls that received
                ' data continue at once without being counted.
                Do While LicznikTCP < 400
                    ileBajtow = 0
                    Do While StrumienTCP.DataAvailable
                        LiczTCPNoop = 0
                        ileBajtow = StrumienTCP.Read(OdebraneDane, 0, OdebraneDane.Length)
                        DaneJSON.Append(TekstTCP(OdebraneDane, ileBajtow))
                    Loop
                    ' The end of the reply is found from the last chunk read. The bytes at
                    ' ileBajtow-1 down to ileBajtow-7 are scanned for ETX (3), stopping before
                    ' index 0, so a chunk of a single byte is never checked.
                    If ileBajtow > 0 Then
                        For i As Integer = 1 To 7
                            If ileBajtow - i <= 0 Then
                                Exit For
                            End If
                            If OdebraneDane(ileBajtow - i) = 3 Then
                                OdpwStatusu = True
                                Exit For
                            End If
                        Next
                        If OdpwStatusu Then
                            Exit Do
                        End If
                        Continue Do
                    End If
                    Thread.Sleep(5)
                    LicznikTCP += 1
                Loop

                If OdpwStatusu Then
                    Dim DaneJSONStr As String = DaneJSON.ToString
                    ' Text before the first "{" and after the last "}" is cut off, so only the
                    ' JSON object itself is deserialized.
                    If DaneJSONStr.IndexOf("{") > 0 Then DaneJSONStr = DaneJSONStr.Substring(DaneJSONStr.IndexOf("{"))
                    If DaneJSONStr.LastIndexOf("}") < DaneJSONStr.Length - 1 Then DaneJSONStr = DaneJSONStr.Substring(0, DaneJSONStr.LastIndexOf("}") + 1)

                    Dim EtdDocsJson As EtDrukResponse = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSONStr, JsonOptions)
                    ' The reply's Data is itself JSON and is parsed a second time into the
                    ' documents object.
                    Dim Docs As EtDrukDocuments = System.Text.Json.JsonSerializer.Deserialize(Of EtDrukDocuments)(EtdDocsJson.Data.ToString, JsonOptions)
                    ' Documents are deleted on the collector only after PrzetworzOdczyt returns
                    ' True, that is, after every document was written to disk.
                    If PrzetworzOdczyt(Docs) Then
                        Me.BringToFront()
                        Me.Activate()
                        LblRodzajTransm.Text = ""
                        If KasujBezPytania Then
                            LblRodzajTransm.Text = "Kasowanie danych"
                            KasujDokumenty(False)
                        Else
                            If MessageBox.Show("Dane zostały odczytane z kolektora i zapisane na dysku." & vbNewLine & "Czy usunąć te dane z pamięci kolektora?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                LblRodzajTransm.Text = "Kasowanie danych"
                                KasujDokumenty(False)
                            End If
                        End If
                        StatusKolektora()
                        LblRodzajTransm.Text = ""
                        If WyswietlajKomunikaty Then MessageBox.Show("Odczyt zakończony powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("W odczytanych danych występują błędy. Proszę ponowić odczyt.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    MessageBox.Show("Kolektor nie odpowiedział na żądanie statusu.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                RozlaczKolektor = True
                MessageBox.Show("Błąd komunikacji z kolektorem" + vbNewLine + "Połączenie zostało zakończone" + vbNewLine + ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        OdBlokujBut()
        LblRodzajTransm.Text = ""
        ProgressBar1.Style = ProgressBarStyle.Blocks
    End Sub
    Private Sub TestowyDokumemt()

        Dim Do1 As New EtDruk_Android_OpenDB.EtDrukDocumentItem
        Do1.Code = "5900541001069"
        Do1.Quantity = 6
        Dim Do2 As New EtDruk_Android_OpenDB.EtDrukDocumentItem
        Do2.Code = "5901588017457"
        Do2.Quantity = 10

        Dim Dok As New EtDruk_Android_OpenDB.EtDrukDocument
        Dok.DocDate = "2025-02-28"
        Dok.DocType = "PZ"
        Dok.DocNumber = "FV/714/02/2025"
        Dok.CustomerName = "Dostawca Testowy"
        Dok.Items.Add(Do1)
        Dok.Items.Add(Do2)

        Dim Do3 As New EtDruk_Android_OpenDB.EtDrukDocumentItem
        Do3.Code = "5900012000232"
        Do3.Quantity = 12
        Do3.Price = 4.99D
        Dim Do4 As New EtDruk_Android_OpenDB.EtDrukDocumentItem
        Do4.Code = "5900229010215"
        Do4.Quantity = 20
        Do4.Price = 1.39D

        Dim Dok2 As New EtDruk_Android_OpenDB.EtDrukDocument
        Dok2.DocDate = "2025-02-28"
        Dok2.DocType = "Przecena"
        Dok2.Items.Add(Do3)
        Dok2.Items.Add(Do4)

        Dim Dok3 As New EtDruk_Android_OpenDB.EtDrukDocuments
        Dok3.Documents.Add(Dok)
        Dok3.Documents.Add(Dok2)

        Dim DokJSON As New EtDruk_Android_OpenDB.EtDrukResponse
        DokJSON.Response = "Documents"
        DokJSON.Data = Dok3

        System.Text.Json.JsonSerializer.Serialize(DokJSON, DokJSON.GetType, JsonOptions)
    End Sub
    ''' <summary>
    ''' Writes each received document to its own text file in KatalogNaPliki. It returns True only
    ''' if there was at least one document and every file was written. Null or empty Documents
    ''' returns False without writing anything.
    ''' </summary>
    Public Function PrzetworzOdczyt(ByVal DaneEtdruk As EtDrukDocuments) As Boolean
        Dim wynik As Boolean = False
        Try
            LblRodzajTransm.Text = "Odbieranie danych - weryfikacja"
            If DaneEtdruk.Documents.Count > 0 Then
                wynik = True
            End If
        Catch ex As Exception
            Return False
        End Try

        Dim NumerDoc As Integer = 0
        Dim StrmPliku As FileStream = Nothing
        If wynik Then
            LblRodzajTransm.Text = "Odbieranie danych - zapis dokumentów"
            Try
                For Each Doc As EtDruk_Android_OpenDB.EtDrukDocument In DaneEtdruk.Documents
                    NumerDoc += 1
                    LblRodzajTransm.Text = "Odbieranie danych - zapis dokumentów " & NumerDoc
                    Application.DoEvents()

                    Dim NazwaP As String = "", JestWydruk As Boolean = False

                    'Data dokumentu'
                    Dim DataDokumentuDate As Date = Date.MinValue
                    Try
                        ' The date is tried first with time, then as a date only. TryParseExact
                        ' leaves Date.MinValue on failure, which both the fallback test and the
                        ' later SetCreationTime check treat as "no date".
                        Date.TryParseExact(Doc.DocDate, "yyyy-MM-dd HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, DataDokumentuDate)
                    Catch ex As Exception
                    End Try
                    If DataDokumentuDate = Date.MinValue Then
                        Try
                            Date.TryParseExact(Doc.DocDate, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, DataDokumentuDate)
                        Catch ex As Exception
                        End Try
                    End If

                    ' The document type selects the file name. For example, a PZ with number "12",
                    ' customer "ABC" and NIP "123" is written as "Doc_PZ 12 (ABC, 123).txt", and
                    ' with only a customer name as "Doc_PZ 12 (ABC).txt".
                    Select Case Doc.DocType
                        Case "Inwentaryzacja", "Inwent.", "Inwent" 'inwentaryzacja pozostałe
                            If Doc.DocName Is Nothing Then Doc.DocName = "(bez nazwy)"
                            NazwaP = KatalogNaPliki & "Doc_Inw. " & NazPliku(Doc.DocName) & ".txt"
                            SprawdzNazwePliku(NazwaP)
                            StrmPliku = IO.File.Open(NazwaP, FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                        Case "PZ", "WZ", "FA", "WZ/FA" 'dokumenty standardowe
                            If Doc.DocNumber Is Nothing Then Doc.DocNumber = ""
                            If Doc.CustomerName Is Nothing Then Doc.CustomerName = ""
                            If Doc.CustomerNIP Is Nothing Then Doc.CustomerNIP = ""
                            Dim TresKlient As String = Doc.CustomerName & Doc.CustomerNIP
                            If Doc.CustomerName <> "" And Doc.CustomerNIP <> "" Then TresKlient = Doc.CustomerName & ", " & Doc.CustomerNIP
                            If TresKlient <> "" Then TresKlient = " (" & TresKlient & ")"
                            NazwaP = KatalogNaPliki & "Doc_" & NazPliku(Doc.DocType) & " " & NazPliku(Doc.DocNumber & TresKlient) & ".txt"
                            SprawdzNazwePliku(NazwaP)
                            StrmPliku = IO.File.Open(NazwaP, FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                        Case "Własny dok.", "Własny", "Wlasny" 'dokumenty inne
                            If Doc.DocName Is Nothing Then Doc.DocName = "(bez nazwy)"
                            NazwaP = KatalogNaPliki & "Doc_" & NazPliku(Doc.DocName) & ".txt"
                            SprawdzNazwePliku(NazwaP)
                            StrmPliku = IO.File.Open(NazwaP, FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                        ' The print file also goes through SprawdzNazwePliku, so an existing
                        ' Wydruk.txt leads to "Wydruk - kopia 1.txt".
                        Case "Wydruk"
                            JestWydruk = True
                            NazwaP = KatalogNaPliki & "Wydruk.txt"
                            SprawdzNazwePliku(NazwaP)
                            StrmPliku = IO.File.Open(NazwaP, FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                        ' Any other type builds its name from type, name, number and customer. For
                        ' example, DocName "Lista" and DocNumber "5" with no customer give
                        ' "Doc_<type> Lista - 5.txt".
                        Case Else
                            'Zapisuje wszystkie pozostałe
                            If Doc.DocName Is Nothing Then Doc.DocName = ""
                            If Doc.DocNumber Is Nothing Then Doc.DocNumber = ""
                            If Doc.CustomerName Is Nothing Then Doc.CustomerName = ""
                            If Doc.CustomerNIP Is Nothing Then Doc.CustomerNIP = ""
                            Dim TresNazwy As String = Doc.DocName & Doc.DocNumber
                            If Doc.DocName <> "" And Doc.DocNumber <> "" Then TresNazwy = Doc.DocName & " - " & Doc.DocNumber
                            Dim TresKlient As String = Doc.CustomerName & Doc.CustomerNIP
                            If Doc.CustomerName <> "" And Doc.CustomerNIP <> "" Then TresKlient = Doc.CustomerName & ", " & Doc.CustomerNIP
                            If TresKlient <> "" Then TresKlient = " (" & TresKlient & ")"
                            NazwaP = KatalogNaPliki & "Doc_" & NazPliku(If(Doc.DocType, "")) & " " & NazPliku(TresNazwy & TresKlient) & ".txt"
                            SprawdzNazwePliku(NazwaP)
                            StrmPliku = IO.File.Open(NazwaP, FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                    End Select

                    'Sprawdzenie, jeżeli przychodzi cena - to dodatkowo w pliku jest cena,
                    Dim CzyPlikCeny As Boolean = False
                    ' If any item has a price, every line of this document gets a Cena field.
                    For Each Doi As EtDruk_Android_OpenDB.EtDrukDocumentItem In Doc.Items
                        If Doi.Price IsNot Nothing Then
                            CzyPlikCeny = True
                            Exit For
                        End If
                    Next
                    'Zapisanie pozycji do pliku
                    Dim Tekst As String
                    For Each Doi As EtDruk_Android_OpenDB.EtDrukDocumentItem In Doc.Items
                        If CzyPlikCeny Then
                            ' Quantities and prices are written with a dot whatever the culture,
                            ' and the text is encoded with Encoding.Default, e.g.
                            ' "Linia:Kod{5901}Ilosc{2.5}Cena{4.99}" followed by CRLF.
                            Tekst = "Linia:Kod{" & Doi.Code & "}Ilosc{" & Doi.Quantity.ToString.Replace(",", ".") & "}Cena{" & Doi.Price.ToString.Replace(",", ".") & "}" & vbCrLf
                            Dim BuforDane As Byte() = System.Text.Encoding.Default.GetBytes(Tekst)
                            StrmPliku.Write(BuforDane, 0, BuforDane.Length)
                        Else
                            If JestWydruk Then Continue For 'Dla wydruk pomijamy zapis, sam plik służy do wywołania wydruku, ale dla kodów bez cen nie robimy nic
                            Tekst = "Linia:Kod{" & Doi.Code & "}Ilosc{" & Doi.Quantity.ToString.Replace(",", ".") & "}" & vbCrLf
                            Dim BuforDane As Byte() = System.Text.Encoding.Default.GetBytes(Tekst)
                            StrmPliku.Write(BuforDane, 0, BuforDane.Length)
                        End If
                    Next


                    StrmPliku.Close()
                    If DataDokumentuDate <> Date.MinValue Then
                        ' The file's creation time is set to the document date when one was
                        ' parsed; otherwise it keeps the time of writing.
                        IO.File.SetCreationTime(NazwaP, DataDokumentuDate)
                    End If
                Next
            Catch ex As Exception
                ' An error stops at the current document, and files already written stay on disk.
                ' The result is False, so Odbierz deletes nothing on the collector.
                If StrmPliku IsNot Nothing Then StrmPliku.Close()
                MessageBox.Show("Wystąpił błąd podczas zapisu dokumentów na dysku", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Error)
                wynik = False
            End Try
        End If
        Return wynik
    End Function
    ''' <summary>
    ''' Replaces characters that cannot appear in Windows file names with similar ones, e.g.
    ''' "A/1:2*" becomes "A-1;2#".
    ''' </summary>
    Function NazPliku(ByVal Nazwa As String) As String
        Return Nazwa.Replace("\", "_").Replace("/", "-").Replace(":", ";").Replace("*", "#").Replace("?", "_").Replace("""", "'").Replace("<", "{").Replace(">", "}")
    End Function
    ''' <summary>
    ''' If the name is taken, appends " - kopia N" with the first free N, starting at 1. For
    ''' example, "Doc_PZ 12.txt" becomes "Doc_PZ 12 - kopia 1.txt", or "Doc_PZ 12 - kopia 2.txt"
    ''' when that also exists, so a received document does not overwrite an earlier file.
    ''' </summary>
    Private Sub SprawdzNazwePliku(ByRef NazwaPliku As String)
        If IO.File.Exists(NazwaPliku) Then
            Dim Numer As String = 1
            Dim Rozsz As String = IO.Path.GetExtension(NazwaPliku)
            Dim NazBezRozsz As String = IO.Path.GetFileNameWithoutExtension(NazwaPliku)
            Dim NazwaKatalogu As String = IO.Path.GetDirectoryName(NazwaPliku)
            Dim NowaNazwa As String = NazwaKatalogu & "\" & NazBezRozsz & " - kopia " & Numer & Rozsz
            Do While IO.File.Exists(NowaNazwa)
                Numer += 1
                NowaNazwa = NazwaKatalogu & "\" & NazBezRozsz & " - kopia " & Numer & Rozsz
            Loop
            NazwaPliku = NowaNazwa
        End If
    End Sub
    ''' <summary>
    ''' Case-insensitive check whether the reader's result has a column with the given name.
    ''' </summary>
    Friend Function JestPole(ByVal Nazwa As String, ByRef Rekord As OdbcDataReader) As Boolean
        JestPole = False
        For i As Integer = 0 To Rekord.FieldCount - 1
            If Rekord.GetName(i).ToLower = Nazwa.ToLower Then
                Return True
            End If
        Next
    End Function

    Private Sub MenuPokazUkryjOkno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPokazUkryjOkno.Click
        PokazUkryjApp()
    End Sub
    Private Sub MenuKonfiguracja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKonfiguracja.Click
        Dim Frm As New FormKonfig
        Frm.Show()

    End Sub
    Private Sub MenuZamknijAplikacje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZamknijAplikacje.Click
        ' The second button, No, is the default, so Enter keeps the program running; any answer
        ' other than No closes it.
        If MessageBox.Show("Zamknięcie aplikacji wyłączy możliwość połączenia się kolektora EtDruk Android." & vbNewLine & "Czy na pewno chcesz zamknąć program?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.No Then
            ZamknijApp()
        End If
    End Sub
    ''' <summary>
    ''' Full shutdown: Przerwij stops a running send loop, and ZamknijAplikacje lets FormClosing
    ''' allow the close instead of hiding. The listener and timer are stopped, and the tray icon is
    ''' cleared before Close.
    ''' </summary>
    Private Sub ZamknijApp()
        Przerwij = True
        ZamknijAplikacje = True
        Try
            If SerwerTCP IsNot Nothing Then SerwerTCP.Stop()
        Catch ex As Exception
        End Try
        TimerSprwTle.Stop()
        IkonaTray.Icon = Nothing
        IkonaTray.Visible = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' A normal close only hides the window to the tray, so the listener and the timer keep
    ''' running. A Windows shutdown, or a close after ZamknijApp has set ZamknijAplikacje, lets the
    ''' form close.
    ''' </summary>
    Private Sub FormWeWy_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown Then
            ZamknijApp()
        Else
            If ZamknijAplikacje = False Then
                PokazUkryjApp()
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' The menu text doubles as the visibility state: "Ukryj okno" means the window is currently
    ''' shown.
    ''' </summary>
    Private Sub PokazUkryjApp()
        If Me.MenuPokazUkryjOkno.Text = "Ukryj okno" Then
            MenuPokazUkryjOkno.Text = "Pokaż okno"
            ZapiszTylkoPoz(Me)
            ' ShowInTaskbar recreates the window, which Mono can't do for a minimized one.
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
        Else
            MenuPokazUkryjOkno.Text = "Ukryj okno"
            ' The state is restored before ShowInTaskbar is set, the reverse of the hiding order,
            ' so the window is no longer minimized when it is recreated.
            Me.WindowState = FormWindowState.Normal
            Me.ShowInTaskbar = True
        End If
    End Sub
    Private Sub IkonaTray_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles IkonaTray.MouseDoubleClick
        PokazUkryjApp()
    End Sub
#End Region
    ''' <summary>
    ''' Slides the panel by its width minus the button's right edge. For example, a width of 300
    ''' with the button at Left 0 and Width 20 moves it 280 pixels. The button text and the colour
    ''' record which way it moved last.
    ''' </summary>
    Private Sub ButWysun_Click(sender As Object, e As EventArgs) Handles ButWysun.Click
        If Me.ButWysun.Text = "<" Then
            PanelWysuwany.BackColor = Color.Silver
            ButWysun.Text = ">"
            PanelWysuwany.Left -= (PanelWysuwany.Width - ButWysun.Left - ButWysun.Width)
        Else
            PanelWysuwany.BackColor = Color.White
            ButWysun.Text = "<"
            PanelWysuwany.Left += PanelWysuwany.Width - ButWysun.Left - ButWysun.Width
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread and turns changes of DaneKolektora into UI transitions.
    ''' LblWersjaProgramu showing "---" marks the disconnected display, so each branch acts once per
    ''' connect or disconnect instead of on every tick.
    ''' </summary>
    Private Sub TimerSprwTle_Tick(sender As Object, e As EventArgs) Handles TimerSprwTle.Tick
        If DaneKolektora Is Nothing Then
            If LblWersjaProgramu.Text <> "---" Then
                LblNazwaKolektora.Text = "---"
                LblNumerSeryjny.Text = "---"
                LblWersjaProgramu.Text = "---"
                LblDataBazyDanychKolekt.Text = "---"
                LblIleTowarow.Text = "---"
                LblIleDokumentow.Text = "---"

                ButRozlaczKolektor.Visible = False
                PanelPrzyciski.Enabled = False
                PanelWew.Enabled = False
            End If
        Else
            If LblWersjaProgramu.Text = "---" Then
                AktualizujWyswietlDaneKolaktora()
                ButRozlaczKolektor.Visible = True
                PanelPrzyciski.Enabled = True
                PanelWew.Enabled = True
                'Czy po połączeniu synchronizować/pobierać dane
                If OdczytParam("Konfiguracja", "Synchronizuj automatycznie przy połączeniu", "Nie") = "Tak" Then
                    Odbierz(False)
                    Wyslij(TypTransmisji.Zmiany, JakieTowary.WgKonfiguracji)
                End If
                ' Checked again because a failed status reply during the transfers above clears
                ' DaneKolektora.
                If DaneKolektora IsNot Nothing Then
                    Dim tresc As String = "Numer: " & DaneKolektora.SerialNumber
                    If DaneKolektora.FriendlyName IsNot Nothing AndAlso DaneKolektora.FriendlyName.ToString <> "" Then tresc = "Nazwa: " & DaneKolektora.FriendlyName
                    ' When the window is to be shown, a window already visible only gets the
                    ' balloon, and a hidden one is brought up instead.
                    If OdczytParam("Konfiguracja", "Pokaż okno komunikacji", "Tak") = "Tak" Then
                        If Me.MenuPokazUkryjOkno.Text = "Ukryj okno" Then
                            Me.IkonaTray.ShowBalloonTip(5, "Kolektor Połączony", tresc & vbNewLine & "Baza: " & DaneKolektora.DataBaseDate, ToolTipIcon.Info)
                        Else
                            PokazUkryjApp()
                        End If
                    Else
                        Me.IkonaTray.ShowBalloonTip(5, "Kolektor Połączony", tresc & vbNewLine & "Baza: " & DaneKolektora.DataBaseDate, ToolTipIcon.Info)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the device info into the labels, which other methods read as state. LblNumerSeryjny
    ''' names the copy file, and LblIleTowarow and LblIleDokumentow decide what Wyslij and Odbierz
    ''' do. LblDataBazyDanychKolekt is compared with the first line of the copy file.
    ''' </summary>
    Private Sub AktualizujWyswietlDaneKolaktora()
        LblNazwaKolektora.Text = DaneKolektora.FriendlyName
        LblNumerSeryjny.Text = DaneKolektora.SerialNumber
        LblWersjaProgramu.Text = DaneKolektora.AppVersion
        LblDataBazyDanychKolekt.Text = DaneKolektora.DataBaseDate
        LblIleTowarow.Text = DaneKolektora.ProductsCount
        LblIleDokumentow.Text = DaneKolektora.DocumentsCount
    End Sub

    ''' <summary>
    ''' Only raises the shared RozlaczKolektor flag; nothing in this form touches the connection
    ''' here.
    ''' </summary>
    Private Sub ButRozlaczKolektor_Click(sender As Object, e As EventArgs) Handles ButRozlaczKolektor.Click
        RozlaczKolektor = True
    End Sub
    ''' <summary>
    ''' Flattens text so it fits on one line: line breaks and tabs become spaces, then one pass
    ''' shortens runs of spaces. For example, "a" CRLF CRLF "b" becomes "a  b" and then "a b". This
    ''' keeps the tab-separated lines of the copy file intact.
    ''' </summary>
    Private Function UsunEnter(ByVal Tresc As String) As String
        Return Tresc.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ").Replace("   ", " ").Replace("  ", " ")
    End Function
    Private Sub PicturePelrimex_Click(sender As Object, e As EventArgs) Handles PicturePelrimex.Click
        ' Mono on Linux no longer hands a bare address to the system browser, so xdg-open gets it there.
        Dim Adres As String = "https://vendor.example/etdruk-mobilny-system-wydruku-etykiet/"
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", Adres) Else Process.Start(Adres)
    End Sub
End Class
