<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWeWy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWeWy))
        Me.PanelPrzyciski = New System.Windows.Forms.Panel()
        Me.ButSynchronizuj = New System.Windows.Forms.Button()
        Me.ButOdbierz = New System.Windows.Forms.Button()
        Me.GroupMetodaSynch = New System.Windows.Forms.GroupBox()
        Me.RadioSyncZmianyIstotneEtyk = New System.Windows.Forms.RadioButton()
        Me.RadioSyncZmianyPozaStanem = New System.Windows.Forms.RadioButton()
        Me.RadioSyncWszystZmiany = New System.Windows.Forms.RadioButton()
        Me.PanelDolny = New System.Windows.Forms.Panel()
        Me.LblRodzajTransm = New System.Windows.Forms.Label()
        Me.GroupPodlaczonyKolektor = New System.Windows.Forms.GroupBox()
        Me.ButRozlaczKolektor = New System.Windows.Forms.Button()
        Me.PicturePelrimex = New System.Windows.Forms.PictureBox()
        Me.LblWersjaProgramu = New System.Windows.Forms.Label()
        Me.LblIleDokumentow = New System.Windows.Forms.Label()
        Me.LblIleTowarow = New System.Windows.Forms.Label()
        Me.LblDataBazyDanychKolekt = New System.Windows.Forms.Label()
        Me.LblNazwaKolektora = New System.Windows.Forms.Label()
        Me.LblNumerSeryjny = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PanelWew = New System.Windows.Forms.Panel()
        Me.ButWysun = New System.Windows.Forms.Button()
        Me.ButWyslijZmiany = New System.Windows.Forms.Button()
        Me.ButWyslijWszystko = New System.Windows.Forms.Button()
        Me.ButKasujBaze = New System.Windows.Forms.Button()
        Me.ButStatus = New System.Windows.Forms.Button()
        Me.ButKasujDokumenty = New System.Windows.Forms.Button()
        Me.PanelWysuwany = New System.Windows.Forms.Panel()
        Me.IkonaTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuPokazUkryjOkno = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuKonfiguracja = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuZamknijAplikacje = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerSprwTle = New System.Windows.Forms.Timer(Me.components)
        Me.PanelPrzyciski.SuspendLayout()
        Me.GroupMetodaSynch.SuspendLayout()
        Me.PanelDolny.SuspendLayout()
        Me.GroupPodlaczonyKolektor.SuspendLayout()
        CType(Me.PicturePelrimex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWew.SuspendLayout()
        Me.PanelWysuwany.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelPrzyciski
        '
        Me.PanelPrzyciski.Controls.Add(Me.ButSynchronizuj)
        Me.PanelPrzyciski.Controls.Add(Me.ButOdbierz)
        Me.PanelPrzyciski.Controls.Add(Me.ButStatus)
        Me.PanelPrzyciski.Enabled = False
        Me.PanelPrzyciski.Location = New System.Drawing.Point(16, 11)
        Me.PanelPrzyciski.Name = "PanelPrzyciski"
        Me.PanelPrzyciski.Size = New System.Drawing.Size(322, 91)
        Me.PanelPrzyciski.TabIndex = 14
        '
        'ButSynchronizuj
        '
        Me.ButSynchronizuj.BackColor = System.Drawing.Color.Silver
        Me.ButSynchronizuj.Image = CType(resources.GetObject("ButSynchronizuj.Image"), System.Drawing.Image)
        Me.ButSynchronizuj.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButSynchronizuj.Location = New System.Drawing.Point(20, 3)
        Me.ButSynchronizuj.Name = "ButSynchronizuj"
        Me.ButSynchronizuj.Size = New System.Drawing.Size(80, 80)
        Me.ButSynchronizuj.TabIndex = 2
        Me.ButSynchronizuj.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButSynchronizuj.UseVisualStyleBackColor = False
        '
        'ButOdbierz
        '
        Me.ButOdbierz.BackColor = System.Drawing.Color.Silver
        Me.ButOdbierz.Image = CType(resources.GetObject("ButOdbierz.Image"), System.Drawing.Image)
        Me.ButOdbierz.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButOdbierz.Location = New System.Drawing.Point(120, 3)
        Me.ButOdbierz.Name = "ButOdbierz"
        Me.ButOdbierz.Size = New System.Drawing.Size(80, 80)
        Me.ButOdbierz.TabIndex = 3
        Me.ButOdbierz.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButOdbierz.UseVisualStyleBackColor = False
        '
        'GroupMetodaSynch
        '
        Me.GroupMetodaSynch.Controls.Add(Me.RadioSyncZmianyIstotneEtyk)
        Me.GroupMetodaSynch.Controls.Add(Me.RadioSyncZmianyPozaStanem)
        Me.GroupMetodaSynch.Controls.Add(Me.RadioSyncWszystZmiany)
        Me.GroupMetodaSynch.Location = New System.Drawing.Point(36, 113)
        Me.GroupMetodaSynch.Name = "GroupMetodaSynch"
        Me.GroupMetodaSynch.Size = New System.Drawing.Size(279, 82)
        Me.GroupMetodaSynch.TabIndex = 1
        Me.GroupMetodaSynch.TabStop = False
        Me.GroupMetodaSynch.Text = "Metoda synchronizacji (wysyłania zmian)"
        '
        'RadioSyncZmianyIstotneEtyk
        '
        Me.RadioSyncZmianyIstotneEtyk.AutoSize = True
        Me.RadioSyncZmianyIstotneEtyk.Checked = True
        Me.RadioSyncZmianyIstotneEtyk.Location = New System.Drawing.Point(15, 58)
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
        Me.RadioSyncZmianyPozaStanem.Location = New System.Drawing.Point(15, 38)
        Me.RadioSyncZmianyPozaStanem.Name = "RadioSyncZmianyPozaStanem"
        Me.RadioSyncZmianyPozaStanem.Size = New System.Drawing.Size(219, 17)
        Me.RadioSyncZmianyPozaStanem.TabIndex = 1
        Me.RadioSyncZmianyPozaStanem.Text = "wszystkie zmiany poza stanem magazynu"
        Me.RadioSyncZmianyPozaStanem.UseVisualStyleBackColor = True
        '
        'RadioSyncWszystZmiany
        '
        Me.RadioSyncWszystZmiany.AutoSize = True
        Me.RadioSyncWszystZmiany.Location = New System.Drawing.Point(15, 18)
        Me.RadioSyncWszystZmiany.Name = "RadioSyncWszystZmiany"
        Me.RadioSyncWszystZmiany.Size = New System.Drawing.Size(105, 17)
        Me.RadioSyncWszystZmiany.TabIndex = 0
        Me.RadioSyncWszystZmiany.Text = "wszystkie zmiany"
        Me.RadioSyncWszystZmiany.UseVisualStyleBackColor = True
        '
        'PanelDolny
        '
        Me.PanelDolny.Controls.Add(Me.LblRodzajTransm)
        Me.PanelDolny.Controls.Add(Me.GroupPodlaczonyKolektor)
        Me.PanelDolny.Controls.Add(Me.ProgressBar1)
        Me.PanelDolny.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDolny.Location = New System.Drawing.Point(8, 212)
        Me.PanelDolny.Name = "PanelDolny"
        Me.PanelDolny.Size = New System.Drawing.Size(368, 201)
        Me.PanelDolny.TabIndex = 2
        '
        'LblRodzajTransm
        '
        Me.LblRodzajTransm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblRodzajTransm.AutoSize = True
        Me.LblRodzajTransm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblRodzajTransm.Location = New System.Drawing.Point(9, 8)
        Me.LblRodzajTransm.Name = "LblRodzajTransm"
        Me.LblRodzajTransm.Size = New System.Drawing.Size(69, 13)
        Me.LblRodzajTransm.TabIndex = 0
        Me.LblRodzajTransm.Text = "Stan operacji"
        '
        'GroupPodlaczonyKolektor
        '
        Me.GroupPodlaczonyKolektor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.ButRozlaczKolektor)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.PicturePelrimex)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblWersjaProgramu)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblIleDokumentow)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblIleTowarow)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblDataBazyDanychKolekt)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblNazwaKolektora)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.LblNumerSeryjny)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label5)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label4)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label8)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label6)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label7)
        Me.GroupPodlaczonyKolektor.Controls.Add(Me.Label9)
        Me.GroupPodlaczonyKolektor.Location = New System.Drawing.Point(8, 48)
        Me.GroupPodlaczonyKolektor.Name = "GroupPodlaczonyKolektor"
        Me.GroupPodlaczonyKolektor.Size = New System.Drawing.Size(352, 148)
        Me.GroupPodlaczonyKolektor.TabIndex = 2
        Me.GroupPodlaczonyKolektor.TabStop = False
        Me.GroupPodlaczonyKolektor.Text = "Podłączony kolektor"
        '
        'ButRozlaczKolektor
        '
        Me.ButRozlaczKolektor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButRozlaczKolektor.Location = New System.Drawing.Point(276, 15)
        Me.ButRozlaczKolektor.Name = "ButRozlaczKolektor"
        Me.ButRozlaczKolektor.Size = New System.Drawing.Size(68, 23)
        Me.ButRozlaczKolektor.TabIndex = 9
        Me.ButRozlaczKolektor.Text = "Rozłącz"
        Me.ButRozlaczKolektor.UseVisualStyleBackColor = True
        Me.ButRozlaczKolektor.Visible = False
        '
        'PicturePelrimex
        '
        Me.PicturePelrimex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicturePelrimex.Image = CType(resources.GetObject("PicturePelrimex.Image"), System.Drawing.Image)
        Me.PicturePelrimex.Location = New System.Drawing.Point(226, 100)
        Me.PicturePelrimex.Name = "PicturePelrimex"
        Me.PicturePelrimex.Size = New System.Drawing.Size(122, 42)
        Me.PicturePelrimex.TabIndex = 8
        Me.PicturePelrimex.TabStop = False
        '
        'LblWersjaProgramu
        '
        Me.LblWersjaProgramu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblWersjaProgramu.Location = New System.Drawing.Point(129, 60)
        Me.LblWersjaProgramu.Name = "LblWersjaProgramu"
        Me.LblWersjaProgramu.Size = New System.Drawing.Size(170, 20)
        Me.LblWersjaProgramu.TabIndex = 1
        Me.LblWersjaProgramu.Text = "---"
        '
        'LblIleDokumentow
        '
        Me.LblIleDokumentow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblIleDokumentow.Location = New System.Drawing.Point(129, 120)
        Me.LblIleDokumentow.Name = "LblIleDokumentow"
        Me.LblIleDokumentow.Size = New System.Drawing.Size(105, 20)
        Me.LblIleDokumentow.TabIndex = 1
        Me.LblIleDokumentow.Text = "---"
        '
        'LblIleTowarow
        '
        Me.LblIleTowarow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblIleTowarow.Location = New System.Drawing.Point(129, 100)
        Me.LblIleTowarow.Name = "LblIleTowarow"
        Me.LblIleTowarow.Size = New System.Drawing.Size(105, 20)
        Me.LblIleTowarow.TabIndex = 1
        Me.LblIleTowarow.Text = "---"
        '
        'LblDataBazyDanychKolekt
        '
        Me.LblDataBazyDanychKolekt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblDataBazyDanychKolekt.Location = New System.Drawing.Point(129, 80)
        Me.LblDataBazyDanychKolekt.Name = "LblDataBazyDanychKolekt"
        Me.LblDataBazyDanychKolekt.Size = New System.Drawing.Size(170, 20)
        Me.LblDataBazyDanychKolekt.TabIndex = 1
        Me.LblDataBazyDanychKolekt.Text = "---"
        '
        'LblNazwaKolektora
        '
        Me.LblNazwaKolektora.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblNazwaKolektora.AutoEllipsis = True
        Me.LblNazwaKolektora.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblNazwaKolektora.Location = New System.Drawing.Point(129, 20)
        Me.LblNazwaKolektora.Name = "LblNazwaKolektora"
        Me.LblNazwaKolektora.Size = New System.Drawing.Size(215, 20)
        Me.LblNazwaKolektora.TabIndex = 1
        Me.LblNazwaKolektora.Text = "---"
        '
        'LblNumerSeryjny
        '
        Me.LblNumerSeryjny.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblNumerSeryjny.AutoEllipsis = True
        Me.LblNumerSeryjny.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblNumerSeryjny.Location = New System.Drawing.Point(129, 40)
        Me.LblNumerSeryjny.Name = "LblNumerSeryjny"
        Me.LblNumerSeryjny.Size = New System.Drawing.Size(215, 20)
        Me.LblNumerSeryjny.TabIndex = 1
        Me.LblNumerSeryjny.Text = "---"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(21, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Liczba dokumentów:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(21, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Wersja programu:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(21, 100)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 20)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Liczba towarów:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(21, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Data bazy danych:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(21, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 20)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Nazwa kolektora:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(21, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 20)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Numer seryjny:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 24)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(352, 16)
        Me.ProgressBar1.TabIndex = 1
        '
        'PanelWew
        '
        Me.PanelWew.BackColor = System.Drawing.Color.White
        Me.PanelWew.Controls.Add(Me.ButWysun)
        Me.PanelWew.Controls.Add(Me.ButWyslijZmiany)
        Me.PanelWew.Controls.Add(Me.ButWyslijWszystko)
        Me.PanelWew.Controls.Add(Me.ButKasujBaze)
        Me.PanelWew.Controls.Add(Me.ButKasujDokumenty)
        Me.PanelWew.Enabled = False
        Me.PanelWew.Location = New System.Drawing.Point(3, 3)
        Me.PanelWew.Name = "PanelWew"
        Me.PanelWew.Size = New System.Drawing.Size(200, 180)
        Me.PanelWew.TabIndex = 0
        '
        'ButWysun
        '
        Me.ButWysun.Location = New System.Drawing.Point(5, 70)
        Me.ButWysun.Name = "ButWysun"
        Me.ButWysun.Size = New System.Drawing.Size(15, 29)
        Me.ButWysun.TabIndex = 0
        Me.ButWysun.Text = "<"
        Me.ButWysun.UseVisualStyleBackColor = True
        '
        'ButWyslijZmiany
        '
        Me.ButWyslijZmiany.BackColor = System.Drawing.Color.Silver
        Me.ButWyslijZmiany.Image = CType(resources.GetObject("ButWyslijZmiany.Image"), System.Drawing.Image)
        Me.ButWyslijZmiany.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButWyslijZmiany.Location = New System.Drawing.Point(25, 7)
        Me.ButWyslijZmiany.Name = "ButWyslijZmiany"
        Me.ButWyslijZmiany.Size = New System.Drawing.Size(80, 80)
        Me.ButWyslijZmiany.TabIndex = 0
        Me.ButWyslijZmiany.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButWyslijZmiany.UseVisualStyleBackColor = False
        '
        'ButWyslijWszystko
        '
        Me.ButWyslijWszystko.BackColor = System.Drawing.Color.Silver
        Me.ButWyslijWszystko.Image = CType(resources.GetObject("ButWyslijWszystko.Image"), System.Drawing.Image)
        Me.ButWyslijWszystko.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButWyslijWszystko.Location = New System.Drawing.Point(111, 7)
        Me.ButWyslijWszystko.Name = "ButWyslijWszystko"
        Me.ButWyslijWszystko.Size = New System.Drawing.Size(80, 80)
        Me.ButWyslijWszystko.TabIndex = 2
        Me.ButWyslijWszystko.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButWyslijWszystko.UseVisualStyleBackColor = False
        '
        'ButKasujBaze
        '
        Me.ButKasujBaze.BackColor = System.Drawing.Color.Silver
        Me.ButKasujBaze.Image = CType(resources.GetObject("ButKasujBaze.Image"), System.Drawing.Image)
        Me.ButKasujBaze.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButKasujBaze.Location = New System.Drawing.Point(25, 93)
        Me.ButKasujBaze.Name = "ButKasujBaze"
        Me.ButKasujBaze.Size = New System.Drawing.Size(80, 80)
        Me.ButKasujBaze.TabIndex = 5
        Me.ButKasujBaze.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButKasujBaze.UseVisualStyleBackColor = False
        '
        'ButStatus
        '
        Me.ButStatus.BackColor = System.Drawing.Color.Silver
        Me.ButStatus.Image = CType(resources.GetObject("ButStatus.Image"), System.Drawing.Image)
        Me.ButStatus.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButStatus.Location = New System.Drawing.Point(219, 4)
        Me.ButStatus.Name = "ButStatus"
        Me.ButStatus.Size = New System.Drawing.Size(80, 80)
        Me.ButStatus.TabIndex = 4
        Me.ButStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButStatus.UseVisualStyleBackColor = False
        '
        'ButKasujDokumenty
        '
        Me.ButKasujDokumenty.BackColor = System.Drawing.Color.Silver
        Me.ButKasujDokumenty.Image = CType(resources.GetObject("ButKasujDokumenty.Image"), System.Drawing.Image)
        Me.ButKasujDokumenty.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButKasujDokumenty.Location = New System.Drawing.Point(111, 93)
        Me.ButKasujDokumenty.Name = "ButKasujDokumenty"
        Me.ButKasujDokumenty.Size = New System.Drawing.Size(80, 80)
        Me.ButKasujDokumenty.TabIndex = 6
        Me.ButKasujDokumenty.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButKasujDokumenty.UseVisualStyleBackColor = False
        '
        'PanelWysuwany
        '
        Me.PanelWysuwany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelWysuwany.BackColor = System.Drawing.Color.Silver
        Me.PanelWysuwany.Controls.Add(Me.PanelWew)
        Me.PanelWysuwany.Location = New System.Drawing.Point(357, 15)
        Me.PanelWysuwany.Name = "PanelWysuwany"
        Me.PanelWysuwany.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelWysuwany.Size = New System.Drawing.Size(207, 186)
        Me.PanelWysuwany.TabIndex = 0
        '
        'IkonaTray
        '
        Me.IkonaTray.ContextMenuStrip = Me.ContextMenuStrip1
        Me.IkonaTray.Icon = CType(resources.GetObject("IkonaTray.Icon"), System.Drawing.Icon)
        Me.IkonaTray.Text = "EtDruk Android"
        Me.IkonaTray.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPokazUkryjOkno, Me.MenuKonfiguracja, Me.MenuZamknijAplikacje})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(167, 70)
        '
        'MenuPokazUkryjOkno
        '
        Me.MenuPokazUkryjOkno.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.MenuPokazUkryjOkno.Name = "MenuPokazUkryjOkno"
        Me.MenuPokazUkryjOkno.Size = New System.Drawing.Size(166, 22)
        Me.MenuPokazUkryjOkno.Text = "Ukryj okno"
        '
        'MenuKonfiguracja
        '
        Me.MenuKonfiguracja.Name = "MenuKonfiguracja"
        Me.MenuKonfiguracja.Size = New System.Drawing.Size(166, 22)
        Me.MenuKonfiguracja.Text = "Konfiguracja"
        '
        'MenuZamknijAplikacje
        '
        Me.MenuZamknijAplikacje.Name = "MenuZamknijAplikacje"
        Me.MenuZamknijAplikacje.Size = New System.Drawing.Size(166, 22)
        Me.MenuZamknijAplikacje.Text = "Zamknij aplikację"
        '
        'FormWeWy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 421)
        Me.Controls.Add(Me.PanelWysuwany)
        Me.Controls.Add(Me.PanelPrzyciski)
        Me.Controls.Add(Me.GroupMetodaSynch)
        Me.Controls.Add(Me.PanelDolny)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormWeWy"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Komunikacja z kolektorem"
        Me.PanelPrzyciski.ResumeLayout(False)
        Me.GroupMetodaSynch.ResumeLayout(False)
        Me.GroupMetodaSynch.PerformLayout()
        Me.PanelDolny.ResumeLayout(False)
        Me.PanelDolny.PerformLayout()
        Me.GroupPodlaczonyKolektor.ResumeLayout(False)
        CType(Me.PicturePelrimex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWew.ResumeLayout(False)
        Me.PanelWysuwany.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PicturePelrimex As System.Windows.Forms.PictureBox
    Friend WithEvents LblNazwaKolektora As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TimerSprwTle As System.Windows.Forms.Timer
    Friend WithEvents ButRozlaczKolektor As System.Windows.Forms.Button
    Friend WithEvents PanelPrzyciski As System.Windows.Forms.Panel
    Friend WithEvents MenuZamknijAplikacje As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblIleDokumentow As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents IkonaTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuPokazUkryjOkno As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuKonfiguracja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblRodzajTransm As System.Windows.Forms.Label
    Friend WithEvents GroupPodlaczonyKolektor As System.Windows.Forms.GroupBox
    Friend WithEvents LblWersjaProgramu As System.Windows.Forms.Label
    Friend WithEvents LblIleTowarow As System.Windows.Forms.Label
    Friend WithEvents LblDataBazyDanychKolekt As System.Windows.Forms.Label
    Friend WithEvents LblNumerSeryjny As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupMetodaSynch As System.Windows.Forms.GroupBox
    Friend WithEvents RadioSyncZmianyIstotneEtyk As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSyncZmianyPozaStanem As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSyncWszystZmiany As System.Windows.Forms.RadioButton
    Friend WithEvents PanelWew As System.Windows.Forms.Panel
    Friend WithEvents ButSynchronizuj As System.Windows.Forms.Button
    Friend WithEvents ButStatus As System.Windows.Forms.Button
    Friend WithEvents ButWysun As System.Windows.Forms.Button
    Friend WithEvents ButWyslijZmiany As System.Windows.Forms.Button
    Friend WithEvents ButKasujBaze As System.Windows.Forms.Button
    Friend WithEvents ButKasujDokumenty As System.Windows.Forms.Button
    Friend WithEvents PanelWysuwany As System.Windows.Forms.Panel
    Friend WithEvents ButWyslijWszystko As System.Windows.Forms.Button
    Friend WithEvents ButOdbierz As System.Windows.Forms.Button
    Friend WithEvents PanelDolny As System.Windows.Forms.Panel
End Class
