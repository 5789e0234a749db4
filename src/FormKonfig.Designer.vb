<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKonfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKonfig))
        Me.ButAnuluj = New System.Windows.Forms.Button()
        Me.ButZapisz = New System.Windows.Forms.Button()
        Me.ButTest = New System.Windows.Forms.Button()
        Me.GroupSync = New System.Windows.Forms.GroupBox()
        Me.CheckUruchomZminimalizowane = New System.Windows.Forms.CheckBox()
        Me.CheckSyncAuto = New System.Windows.Forms.CheckBox()
        Me.CheckSyncPokazOkno = New System.Windows.Forms.CheckBox()
        Me.GroupKatalogPlikow = New System.Windows.Forms.GroupBox()
        Me.ButWskazKatPlikow = New System.Windows.Forms.Button()
        Me.TextKatalogNaPliki = New System.Windows.Forms.TextBox()
        Me.GroupMetodaSynchr = New System.Windows.Forms.GroupBox()
        Me.RadioSyncZmianyIstotneEtyk = New System.Windows.Forms.RadioButton()
        Me.RadioSyncZmianyPozaStanem = New System.Windows.Forms.RadioButton()
        Me.RadioSyncWszystZmiany = New System.Windows.Forms.RadioButton()
        Me.GroupCom = New System.Windows.Forms.GroupBox()
        Me.TextProgramMag = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextPortTCP = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboAdresIP = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelDol = New System.Windows.Forms.Panel()
        Me.LblProszeCzekac = New System.Windows.Forms.Label()
        Me.ButTestCom = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioFormatWyKrotki = New System.Windows.Forms.RadioButton()
        Me.RadioFormatWyDlugi = New System.Windows.Forms.RadioButton()
        Me.GroupSQL = New System.Windows.Forms.GroupBox()
        Me.TextSQL = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LinkLabelOpcjonalnePolaPoEan = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelObowiazkowePolaPoEan = New System.Windows.Forms.LinkLabel()
        Me.GroupDB = New System.Windows.Forms.GroupBox()
        Me.LabelInfoOHasle = New System.Windows.Forms.Label()
        Me.GroupBoxAutoryzacja = New System.Windows.Forms.GroupBox()
        Me.RadioDsn = New System.Windows.Forms.RadioButton()
        Me.RadioTrust = New System.Windows.Forms.RadioButton()
        Me.RadioAuth = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextUser = New System.Windows.Forms.TextBox()
        Me.ComboName = New System.Windows.Forms.ComboBox()
        Me.RadioODBCuser = New System.Windows.Forms.RadioButton()
        Me.RadioODBCsys = New System.Windows.Forms.RadioButton()
        Me.RadioConnectionString = New System.Windows.Forms.RadioButton()
        Me.LabelNazwaODBCConStr = New System.Windows.Forms.Label()
        Me.TextPass = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupSync.SuspendLayout()
        Me.GroupKatalogPlikow.SuspendLayout()
        Me.GroupMetodaSynchr.SuspendLayout()
        Me.GroupCom.SuspendLayout()
        Me.PanelDol.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupSQL.SuspendLayout()
        Me.GroupDB.SuspendLayout()
        Me.GroupBoxAutoryzacja.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButAnuluj
        '
        Me.ButAnuluj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ButAnuluj.Location = New System.Drawing.Point(612, 8)
        Me.ButAnuluj.Name = "ButAnuluj"
        Me.ButAnuluj.Size = New System.Drawing.Size(75, 23)
        Me.ButAnuluj.TabIndex = 3
        Me.ButAnuluj.Text = "Anuluj"
        '
        'ButZapisz
        '
        Me.ButZapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ButZapisz.Location = New System.Drawing.Point(524, 8)
        Me.ButZapisz.Name = "ButZapisz"
        Me.ButZapisz.Size = New System.Drawing.Size(75, 23)
        Me.ButZapisz.TabIndex = 2
        Me.ButZapisz.Text = "Zapisz"
        '
        'ButTest
        '
        Me.ButTest.Location = New System.Drawing.Point(19, 8)
        Me.ButTest.Name = "ButTest"
        Me.ButTest.Size = New System.Drawing.Size(179, 23)
        Me.ButTest.TabIndex = 0
        Me.ButTest.Text = "Test połączenia z bazą danych"
        '
        'GroupSync
        '
        Me.GroupSync.Controls.Add(Me.CheckUruchomZminimalizowane)
        Me.GroupSync.Controls.Add(Me.CheckSyncAuto)
        Me.GroupSync.Controls.Add(Me.CheckSyncPokazOkno)
        Me.GroupSync.Location = New System.Drawing.Point(328, 137)
        Me.GroupSync.Name = "GroupSync"
        Me.GroupSync.Size = New System.Drawing.Size(264, 87)
        Me.GroupSync.TabIndex = 11
        Me.GroupSync.TabStop = False
        '
        'CheckUruchomZminimalizowane
        '
        Me.CheckUruchomZminimalizowane.AutoSize = True
        Me.CheckUruchomZminimalizowane.Location = New System.Drawing.Point(15, 14)
        Me.CheckUruchomZminimalizowane.Name = "CheckUruchomZminimalizowane"
        Me.CheckUruchomZminimalizowane.Size = New System.Drawing.Size(185, 17)
        Me.CheckUruchomZminimalizowane.TabIndex = 11
        Me.CheckUruchomZminimalizowane.Text = "Uruchom zminimalizowane w Tray"
        Me.CheckUruchomZminimalizowane.UseVisualStyleBackColor = True
        '
        'CheckSyncAuto
        '
        Me.CheckSyncAuto.AutoSize = True
        Me.CheckSyncAuto.Location = New System.Drawing.Point(15, 32)
        Me.CheckSyncAuto.Name = "CheckSyncAuto"
        Me.CheckSyncAuto.Size = New System.Drawing.Size(157, 30)
        Me.CheckSyncAuto.TabIndex = 10
        Me.CheckSyncAuto.Text = "Synchronizuj automatycznie" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "przy połączeniu"
        Me.CheckSyncAuto.UseVisualStyleBackColor = True
        '
        'CheckSyncPokazOkno
        '
        Me.CheckSyncPokazOkno.AutoSize = True
        Me.CheckSyncPokazOkno.Checked = True
        Me.CheckSyncPokazOkno.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSyncPokazOkno.Location = New System.Drawing.Point(15, 64)
        Me.CheckSyncPokazOkno.Name = "CheckSyncPokazOkno"
        Me.CheckSyncPokazOkno.Size = New System.Drawing.Size(142, 17)
        Me.CheckSyncPokazOkno.TabIndex = 10
        Me.CheckSyncPokazOkno.Text = "Pokaż okno komunikacji"
        Me.CheckSyncPokazOkno.UseVisualStyleBackColor = True
        '
        'GroupKatalogPlikow
        '
        Me.GroupKatalogPlikow.Controls.Add(Me.ButWskazKatPlikow)
        Me.GroupKatalogPlikow.Controls.Add(Me.TextKatalogNaPliki)
        Me.GroupKatalogPlikow.Location = New System.Drawing.Point(13, 11)
        Me.GroupKatalogPlikow.Name = "GroupKatalogPlikow"
        Me.GroupKatalogPlikow.Size = New System.Drawing.Size(695, 56)
        Me.GroupKatalogPlikow.TabIndex = 4
        Me.GroupKatalogPlikow.TabStop = False
        Me.GroupKatalogPlikow.Text = "Domyślny folder dla plików odebranych z kolektora"
        '
        'ButWskazKatPlikow
        '
        Me.ButWskazKatPlikow.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ButWskazKatPlikow.BackColor = System.Drawing.Color.White
        Me.ButWskazKatPlikow.Image = CType(resources.GetObject("ButWskazKatPlikow.Image"), System.Drawing.Image)
        Me.ButWskazKatPlikow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButWskazKatPlikow.Location = New System.Drawing.Point(604, 11)
        Me.ButWskazKatPlikow.Name = "ButWskazKatPlikow"
        Me.ButWskazKatPlikow.Size = New System.Drawing.Size(80, 40)
        Me.ButWskazKatPlikow.TabIndex = 1
        Me.ButWskazKatPlikow.Text = "Wskaż"
        Me.ButWskazKatPlikow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButWskazKatPlikow.UseVisualStyleBackColor = False
        '
        'TextKatalogNaPliki
        '
        Me.TextKatalogNaPliki.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TextKatalogNaPliki.Location = New System.Drawing.Point(19, 20)
        Me.TextKatalogNaPliki.Name = "TextKatalogNaPliki"
        Me.TextKatalogNaPliki.Size = New System.Drawing.Size(574, 20)
        Me.TextKatalogNaPliki.TabIndex = 0
        '
        'GroupMetodaSynchr
        '
        Me.GroupMetodaSynchr.Controls.Add(Me.RadioSyncZmianyIstotneEtyk)
        Me.GroupMetodaSynchr.Controls.Add(Me.RadioSyncZmianyPozaStanem)
        Me.GroupMetodaSynchr.Controls.Add(Me.RadioSyncWszystZmiany)
        Me.GroupMetodaSynchr.Location = New System.Drawing.Point(13, 137)
        Me.GroupMetodaSynchr.Name = "GroupMetodaSynchr"
        Me.GroupMetodaSynchr.Size = New System.Drawing.Size(302, 87)
        Me.GroupMetodaSynchr.TabIndex = 3
        Me.GroupMetodaSynchr.TabStop = False
        Me.GroupMetodaSynchr.Text = "Metoda synchronizacji (wysyłania zmian)"
        '
        'RadioSyncZmianyIstotneEtyk
        '
        Me.RadioSyncZmianyIstotneEtyk.AutoSize = True
        Me.RadioSyncZmianyIstotneEtyk.Checked = True
        Me.RadioSyncZmianyIstotneEtyk.Location = New System.Drawing.Point(15, 61)
        Me.RadioSyncZmianyIstotneEtyk.Name = "RadioSyncZmianyIstotneEtyk"
        Me.RadioSyncZmianyIstotneEtyk.Size = New System.Drawing.Size(190, 17)
        Me.RadioSyncZmianyIstotneEtyk.TabIndex = 2
        Me.RadioSyncZmianyIstotneEtyk.TabStop = True
        Me.RadioSyncZmianyIstotneEtyk.Text = "zmiany istotne dla wydruku etykiety"
        Me.RadioSyncZmianyIstotneEtyk.UseVisualStyleBackColor = True
        '
        'RadioSyncZmianyPozaStanem
        '
        Me.RadioSyncZmianyPozaStanem.AutoSize = True
        Me.RadioSyncZmianyPozaStanem.Location = New System.Drawing.Point(15, 40)
        Me.RadioSyncZmianyPozaStanem.Name = "RadioSyncZmianyPozaStanem"
        Me.RadioSyncZmianyPozaStanem.Size = New System.Drawing.Size(219, 17)
        Me.RadioSyncZmianyPozaStanem.TabIndex = 1
        Me.RadioSyncZmianyPozaStanem.Text = "wszystkie zmiany poza stanem magazynu"
        Me.RadioSyncZmianyPozaStanem.UseVisualStyleBackColor = True
        '
        'RadioSyncWszystZmiany
        '
        Me.RadioSyncWszystZmiany.AutoSize = True
        Me.RadioSyncWszystZmiany.Location = New System.Drawing.Point(15, 19)
        Me.RadioSyncWszystZmiany.Name = "RadioSyncWszystZmiany"
        Me.RadioSyncWszystZmiany.Size = New System.Drawing.Size(105, 17)
        Me.RadioSyncWszystZmiany.TabIndex = 0
        Me.RadioSyncWszystZmiany.Text = "wszystkie zmiany"
        Me.RadioSyncWszystZmiany.UseVisualStyleBackColor = True
        '
        'GroupCom
        '
        Me.GroupCom.Controls.Add(Me.TextProgramMag)
        Me.GroupCom.Controls.Add(Me.Label7)
        Me.GroupCom.Controls.Add(Me.TextPortTCP)
        Me.GroupCom.Controls.Add(Me.Label1)
        Me.GroupCom.Controls.Add(Me.ComboAdresIP)
        Me.GroupCom.Controls.Add(Me.Label2)
        Me.GroupCom.Location = New System.Drawing.Point(13, 73)
        Me.GroupCom.Name = "GroupCom"
        Me.GroupCom.Size = New System.Drawing.Size(695, 58)
        Me.GroupCom.TabIndex = 6
        Me.GroupCom.TabStop = False
        Me.GroupCom.Text = "Nasłuchujący lokalny adres IP oraz port do odbierania połączeń od kolektorów EtDruk Android"
        '
        'TextProgramMag
        '
        Me.TextProgramMag.Location = New System.Drawing.Point(532, 24)
        Me.TextProgramMag.MaxLength = 20
        Me.TextProgramMag.Name = "TextProgramMag"
        Me.TextProgramMag.Size = New System.Drawing.Size(136, 20)
        Me.TextProgramMag.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(412, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Program magazynowy:"
        '
        'TextPortTCP
        '
        Me.TextPortTCP.Location = New System.Drawing.Point(319, 24)
        Me.TextPortTCP.MaxLength = 6
        Me.TextPortTCP.Name = "TextPortTCP"
        Me.TextPortTCP.Size = New System.Drawing.Size(68, 20)
        Me.TextPortTCP.TabIndex = 9
        Me.TextPortTCP.Text = "4040"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(262, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "&Port TCP:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboAdresIP
        '
        Me.ComboAdresIP.FormattingEnabled = True
        Me.ComboAdresIP.Location = New System.Drawing.Point(78, 24)
        Me.ComboAdresIP.MaxLength = 64
        Me.ComboAdresIP.Name = "ComboAdresIP"
        Me.ComboAdresIP.Size = New System.Drawing.Size(159, 21)
        Me.ComboAdresIP.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Adres IP:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelDol
        '
        Me.PanelDol.Controls.Add(Me.LblProszeCzekac)
        Me.PanelDol.Controls.Add(Me.ButTestCom)
        Me.PanelDol.Controls.Add(Me.ButTest)
        Me.PanelDol.Controls.Add(Me.ButZapisz)
        Me.PanelDol.Controls.Add(Me.ButAnuluj)
        Me.PanelDol.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDol.Location = New System.Drawing.Point(8, 622)
        Me.PanelDol.Name = "PanelDol"
        Me.PanelDol.Size = New System.Drawing.Size(706, 34)
        Me.PanelDol.TabIndex = 1
        '
        'LblProszeCzekac
        '
        Me.LblProszeCzekac.AutoSize = True
        Me.LblProszeCzekac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblProszeCzekac.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LblProszeCzekac.Location = New System.Drawing.Point(408, 10)
        Me.LblProszeCzekac.Name = "LblProszeCzekac"
        Me.LblProszeCzekac.Size = New System.Drawing.Size(111, 15)
        Me.LblProszeCzekac.TabIndex = 4
        Me.LblProszeCzekac.Text = "Proszę czekać..."
        Me.LblProszeCzekac.Visible = False
        '
        'ButTestCom
        '
        Me.ButTestCom.Location = New System.Drawing.Point(204, 8)
        Me.ButTestCom.Name = "ButTestCom"
        Me.ButTestCom.Size = New System.Drawing.Size(174, 23)
        Me.ButTestCom.TabIndex = 1
        Me.ButTestCom.Text = "Test połączenia z kolektorem"
        Me.ButTestCom.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioFormatWyKrotki)
        Me.GroupBox1.Controls.Add(Me.RadioFormatWyDlugi)
        Me.GroupBox1.Location = New System.Drawing.Point(604, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 87)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Format pliku wyjściowego (IR_READ)"
        '
        'RadioFormatWyKrotki
        '
        Me.RadioFormatWyKrotki.AutoSize = True
        Me.RadioFormatWyKrotki.Location = New System.Drawing.Point(19, 61)
        Me.RadioFormatWyKrotki.Name = "RadioFormatWyKrotki"
        Me.RadioFormatWyKrotki.Size = New System.Drawing.Size(52, 17)
        Me.RadioFormatWyKrotki.TabIndex = 1
        Me.RadioFormatWyKrotki.Text = "Krótki"
        Me.RadioFormatWyKrotki.UseVisualStyleBackColor = True
        '
        'RadioFormatWyDlugi
        '
        Me.RadioFormatWyDlugi.AutoSize = True
        Me.RadioFormatWyDlugi.Checked = True
        Me.RadioFormatWyDlugi.Location = New System.Drawing.Point(19, 41)
        Me.RadioFormatWyDlugi.Name = "RadioFormatWyDlugi"
        Me.RadioFormatWyDlugi.Size = New System.Drawing.Size(51, 17)
        Me.RadioFormatWyDlugi.TabIndex = 0
        Me.RadioFormatWyDlugi.TabStop = True
        Me.RadioFormatWyDlugi.Text = "Długi"
        Me.RadioFormatWyDlugi.UseVisualStyleBackColor = True
        '
        'GroupSQL
        '
        Me.GroupSQL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupSQL.Controls.Add(Me.TextSQL)
        Me.GroupSQL.Controls.Add(Me.Label4)
        Me.GroupSQL.Controls.Add(Me.Label11)
        Me.GroupSQL.Controls.Add(Me.Label9)
        Me.GroupSQL.Controls.Add(Me.LinkLabelOpcjonalnePolaPoEan)
        Me.GroupSQL.Controls.Add(Me.LinkLabelObowiazkowePolaPoEan)
        Me.GroupSQL.Location = New System.Drawing.Point(16, 375)
        Me.GroupSQL.Name = "GroupSQL"
        Me.GroupSQL.Size = New System.Drawing.Size(692, 230)
        Me.GroupSQL.TabIndex = 13
        Me.GroupSQL.TabStop = False
        Me.GroupSQL.Text = "Zapytanie SQL"
        '
        'TextSQL
        '
        Me.TextSQL.AcceptsReturn = True
        Me.TextSQL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TextSQL.Location = New System.Drawing.Point(11, 78)
        Me.TextSQL.Multiline = True
        Me.TextSQL.Name = "TextSQL"
        Me.TextSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextSQL.Size = New System.Drawing.Size(671, 142)
        Me.TextSQL.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label4.Location = New System.Drawing.Point(194, 40)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label4.Size = New System.Drawing.Size(485, 39)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "CenaZak, Stan, StawkaVAT, Jednostka, Grupa, Producent, Przelicznik, JednostkaPrzelicz, DataZmiany, CKU, PLU, Symbol, Indeks, Id"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(141, 40)
        Me.Label11.Margin = New System.Windows.Forms.Padding(0)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label11.Size = New System.Drawing.Size(67, 26)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "(aliasy) to:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(154, 20)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Label9.Size = New System.Drawing.Size(165, 19)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "(aliasy) to: Kod, Nazwa i CenaDet"
        '
        'LinkLabelOpcjonalnePolaPoEan
        '
        Me.LinkLabelOpcjonalnePolaPoEan.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabelOpcjonalnePolaPoEan.AutoSize = True
        Me.LinkLabelOpcjonalnePolaPoEan.Location = New System.Drawing.Point(9, 40)
        Me.LinkLabelOpcjonalnePolaPoEan.Name = "LinkLabelOpcjonalnePolaPoEan"
        Me.LinkLabelOpcjonalnePolaPoEan.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.LinkLabelOpcjonalnePolaPoEan.Size = New System.Drawing.Size(134, 19)
        Me.LinkLabelOpcjonalnePolaPoEan.TabIndex = 2
        Me.LinkLabelOpcjonalnePolaPoEan.TabStop = True
        Me.LinkLabelOpcjonalnePolaPoEan.Text = "Opcjonalne pola wynikowe"
        Me.ToolTip1.SetToolTip(Me.LinkLabelOpcjonalnePolaPoEan, resources.GetString("LinkLabelOpcjonalnePolaPoEan.ToolTip"))
        '
        'LinkLabelObowiazkowePolaPoEan
        '
        Me.LinkLabelObowiazkowePolaPoEan.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabelObowiazkowePolaPoEan.AutoSize = True
        Me.LinkLabelObowiazkowePolaPoEan.Location = New System.Drawing.Point(9, 20)
        Me.LinkLabelObowiazkowePolaPoEan.Name = "LinkLabelObowiazkowePolaPoEan"
        Me.LinkLabelObowiazkowePolaPoEan.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.LinkLabelObowiazkowePolaPoEan.Size = New System.Drawing.Size(147, 19)
        Me.LinkLabelObowiazkowePolaPoEan.TabIndex = 0
        Me.LinkLabelObowiazkowePolaPoEan.TabStop = True
        Me.LinkLabelObowiazkowePolaPoEan.Text = "Obowiązkowe pola wynikowe"
        Me.ToolTip1.SetToolTip(Me.LinkLabelObowiazkowePolaPoEan, resources.GetString("LinkLabelObowiazkowePolaPoEan.ToolTip"))
        '
        'GroupDB
        '
        Me.GroupDB.Controls.Add(Me.LabelInfoOHasle)
        Me.GroupDB.Controls.Add(Me.GroupBoxAutoryzacja)
        Me.GroupDB.Controls.Add(Me.ComboName)
        Me.GroupDB.Controls.Add(Me.RadioODBCuser)
        Me.GroupDB.Controls.Add(Me.RadioODBCsys)
        Me.GroupDB.Controls.Add(Me.RadioConnectionString)
        Me.GroupDB.Controls.Add(Me.LabelNazwaODBCConStr)
        Me.GroupDB.Location = New System.Drawing.Point(16, 230)
        Me.GroupDB.Name = "GroupDB"
        Me.GroupDB.Size = New System.Drawing.Size(692, 139)
        Me.GroupDB.TabIndex = 12
        Me.GroupDB.TabStop = False
        Me.GroupDB.Text = "&Typ połączenia z bazą danych"
        '
        'LabelInfoOHasle
        '
        Me.LabelInfoOHasle.AutoSize = True
        Me.LabelInfoOHasle.Location = New System.Drawing.Point(170, 113)
        Me.LabelInfoOHasle.Name = "LabelInfoOHasle"
        Me.LabelInfoOHasle.Size = New System.Drawing.Size(300, 13)
        Me.LabelInfoOHasle.TabIndex = 6
        Me.LabelInfoOHasle.Text = "Hasło w postaci ukrytej jest dostępne jako parametr %%pass%"
        Me.LabelInfoOHasle.Visible = False
        '
        'GroupBoxAutoryzacja
        '
        Me.GroupBoxAutoryzacja.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBoxAutoryzacja.Controls.Add(Me.TextPass)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.Label6)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.RadioDsn)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.RadioTrust)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.RadioAuth)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.Label3)
        Me.GroupBoxAutoryzacja.Controls.Add(Me.TextUser)
        Me.GroupBoxAutoryzacja.Location = New System.Drawing.Point(213, 13)
        Me.GroupBoxAutoryzacja.Name = "GroupBoxAutoryzacja"
        Me.GroupBoxAutoryzacja.Size = New System.Drawing.Size(467, 70)
        Me.GroupBoxAutoryzacja.TabIndex = 5
        Me.GroupBoxAutoryzacja.TabStop = False
        Me.GroupBoxAutoryzacja.Text = "Autoryzacja"
        '
        'RadioDsn
        '
        Me.RadioDsn.AutoSize = True
        Me.RadioDsn.Location = New System.Drawing.Point(18, 32)
        Me.RadioDsn.Name = "RadioDsn"
        Me.RadioDsn.Size = New System.Drawing.Size(213, 17)
        Me.RadioDsn.TabIndex = 1
        Me.RadioDsn.TabStop = True
        Me.RadioDsn.Text = "Użytkownik i hasło z konfiguracji &ODBC"
        Me.RadioDsn.UseVisualStyleBackColor = True
        '
        'RadioTrust
        '
        Me.RadioTrust.AutoSize = True
        Me.RadioTrust.Location = New System.Drawing.Point(18, 16)
        Me.RadioTrust.Name = "RadioTrust"
        Me.RadioTrust.Size = New System.Drawing.Size(120, 17)
        Me.RadioTrust.TabIndex = 0
        Me.RadioTrust.TabStop = True
        Me.RadioTrust.Text = "Połączenie &zaufane"
        Me.RadioTrust.UseVisualStyleBackColor = True
        '
        'RadioAuth
        '
        Me.RadioAuth.AutoSize = True
        Me.RadioAuth.Location = New System.Drawing.Point(18, 48)
        Me.RadioAuth.Name = "RadioAuth"
        Me.RadioAuth.Size = New System.Drawing.Size(177, 17)
        Me.RadioAuth.TabIndex = 2
        Me.RadioAuth.TabStop = True
        Me.RadioAuth.Text = "&Użytkownik i hasło podane tutaj"
        Me.RadioAuth.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(278, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "&Użytkownik"
        '
        'TextUser
        '
        Me.TextUser.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.TextUser.Location = New System.Drawing.Point(351, 16)
        Me.TextUser.MaxLength = 64
        Me.TextUser.Name = "TextUser"
        Me.TextUser.Size = New System.Drawing.Size(100, 20)
        Me.TextUser.TabIndex = 4
        '
        'ComboName
        '
        Me.ComboName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ComboName.FormattingEnabled = True
        Me.ComboName.Location = New System.Drawing.Point(151, 89)
        Me.ComboName.MaxDropDownItems = 16
        Me.ComboName.Name = "ComboName"
        Me.ComboName.Size = New System.Drawing.Size(529, 21)
        Me.ComboName.TabIndex = 4
        '
        'RadioODBCuser
        '
        Me.RadioODBCuser.AutoSize = True
        Me.RadioODBCuser.Location = New System.Drawing.Point(31, 16)
        Me.RadioODBCuser.Name = "RadioODBCuser"
        Me.RadioODBCuser.Size = New System.Drawing.Size(117, 17)
        Me.RadioODBCuser.TabIndex = 0
        Me.RadioODBCuser.Text = "ODBC &użytkownika"
        Me.RadioODBCuser.UseVisualStyleBackColor = True
        '
        'RadioODBCsys
        '
        Me.RadioODBCsys.AutoSize = True
        Me.RadioODBCsys.Checked = True
        Me.RadioODBCsys.Location = New System.Drawing.Point(31, 41)
        Me.RadioODBCsys.Name = "RadioODBCsys"
        Me.RadioODBCsys.Size = New System.Drawing.Size(110, 17)
        Me.RadioODBCsys.TabIndex = 1
        Me.RadioODBCsys.TabStop = True
        Me.RadioODBCsys.Text = "ODBC &systemowe"
        Me.RadioODBCsys.UseVisualStyleBackColor = True
        '
        'RadioConnectionString
        '
        Me.RadioConnectionString.AutoSize = True
        Me.RadioConnectionString.Location = New System.Drawing.Point(31, 66)
        Me.RadioConnectionString.Name = "RadioConnectionString"
        Me.RadioConnectionString.Size = New System.Drawing.Size(107, 17)
        Me.RadioConnectionString.TabIndex = 2
        Me.RadioConnectionString.Text = "&Connection string"
        Me.RadioConnectionString.UseVisualStyleBackColor = True
        '
        'LabelNazwaODBCConStr
        '
        Me.LabelNazwaODBCConStr.AutoSize = True
        Me.LabelNazwaODBCConStr.Location = New System.Drawing.Point(13, 94)
        Me.LabelNazwaODBCConStr.Name = "LabelNazwaODBCConStr"
        Me.LabelNazwaODBCConStr.Size = New System.Drawing.Size(129, 13)
        Me.LabelNazwaODBCConStr.TabIndex = 3
        Me.LabelNazwaODBCConStr.Text = "&Nazwa połączenia ODBC"
        '
        'TextPass
        '
        Me.TextPass.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.TextPass.Location = New System.Drawing.Point(351, 42)
        Me.TextPass.MaxLength = 128
        Me.TextPass.Name = "TextPass"
        Me.TextPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextPass.Size = New System.Drawing.Size(100, 20)
        Me.TextPass.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(278, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "&Hasło"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 15000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'FormKonfig
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(722, 664)
        Me.Controls.Add(Me.GroupSQL)
        Me.Controls.Add(Me.GroupDB)
        Me.Controls.Add(Me.GroupSync)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupKatalogPlikow)
        Me.Controls.Add(Me.GroupMetodaSynchr)
        Me.Controls.Add(Me.GroupCom)
        Me.Controls.Add(Me.PanelDol)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(738, 640)
        Me.Name = "FormKonfig"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Text = "Konfiguracja"
        Me.GroupSync.ResumeLayout(False)
        Me.GroupSync.PerformLayout()
        Me.GroupKatalogPlikow.ResumeLayout(False)
        Me.GroupKatalogPlikow.PerformLayout()
        Me.GroupMetodaSynchr.ResumeLayout(False)
        Me.GroupMetodaSynchr.PerformLayout()
        Me.GroupCom.ResumeLayout(False)
        Me.GroupCom.PerformLayout()
        Me.PanelDol.ResumeLayout(False)
        Me.PanelDol.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupSQL.ResumeLayout(False)
        Me.GroupSQL.PerformLayout()
        Me.GroupDB.ResumeLayout(False)
        Me.GroupDB.PerformLayout()
        Me.GroupBoxAutoryzacja.ResumeLayout(False)
        Me.GroupBoxAutoryzacja.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TextProgramMag As System.Windows.Forms.TextBox
    Friend WithEvents LblProszeCzekac As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CheckUruchomZminimalizowane As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioFormatWyKrotki As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFormatWyDlugi As System.Windows.Forms.RadioButton
    Friend WithEvents GroupSQL As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LinkLabelOpcjonalnePolaPoEan As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelObowiazkowePolaPoEan As System.Windows.Forms.LinkLabel
    Friend WithEvents TextSQL As System.Windows.Forms.TextBox
    Friend WithEvents GroupDB As System.Windows.Forms.GroupBox
    Friend WithEvents LabelInfoOHasle As System.Windows.Forms.Label
    Friend WithEvents GroupBoxAutoryzacja As System.Windows.Forms.GroupBox
    Friend WithEvents RadioDsn As System.Windows.Forms.RadioButton
    Friend WithEvents RadioTrust As System.Windows.Forms.RadioButton
    Friend WithEvents RadioAuth As System.Windows.Forms.RadioButton
    Friend WithEvents TextPass As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextUser As System.Windows.Forms.TextBox
    Friend WithEvents ComboName As System.Windows.Forms.ComboBox
    Friend WithEvents RadioODBCuser As System.Windows.Forms.RadioButton
    Friend WithEvents RadioODBCsys As System.Windows.Forms.RadioButton
    Friend WithEvents RadioConnectionString As System.Windows.Forms.RadioButton
    Friend WithEvents LabelNazwaODBCConStr As System.Windows.Forms.Label
    Friend WithEvents GroupCom As System.Windows.Forms.GroupBox
    Friend WithEvents TextPortTCP As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboAdresIP As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupSync As System.Windows.Forms.GroupBox
    Friend WithEvents CheckSyncAuto As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSyncPokazOkno As System.Windows.Forms.CheckBox
    Friend WithEvents GroupKatalogPlikow As System.Windows.Forms.GroupBox
    Friend WithEvents ButWskazKatPlikow As System.Windows.Forms.Button
    Friend WithEvents TextKatalogNaPliki As System.Windows.Forms.TextBox
    Friend WithEvents GroupMetodaSynchr As System.Windows.Forms.GroupBox
    Friend WithEvents RadioSyncZmianyIstotneEtyk As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSyncZmianyPozaStanem As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSyncWszystZmiany As System.Windows.Forms.RadioButton
    Friend WithEvents ButAnuluj As System.Windows.Forms.Button
    Friend WithEvents ButZapisz As System.Windows.Forms.Button
    Friend WithEvents ButTestCom As System.Windows.Forms.Button
    Friend WithEvents PanelDol As System.Windows.Forms.Panel
    Friend WithEvents ButTest As System.Windows.Forms.Button
End Class
