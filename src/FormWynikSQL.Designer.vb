<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormWynikSQL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWynikSQL))
        Me.PanelGora = New System.Windows.Forms.Panel()
        Me.LabelWynik = New System.Windows.Forms.Label()
        Me.PanelSrodek = New System.Windows.Forms.Panel()
        Me.DataGridViewWynik = New System.Windows.Forms.DataGridView()
        Me.LabelProszeCzekac = New System.Windows.Forms.Label()
        Me.PanelDol = New System.Windows.Forms.Panel()
        Me.ButDod = New System.Windows.Forms.Button()
        Me.ButOk = New System.Windows.Forms.Button()
        Me.PanelGora.SuspendLayout()
        Me.PanelSrodek.SuspendLayout()
        CType(Me.DataGridViewWynik, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDol.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelGora
        '
        Me.PanelGora.AutoSize = True
        Me.PanelGora.Controls.Add(Me.LabelWynik)
        Me.PanelGora.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelGora.Location = New System.Drawing.Point(0, 0)
        Me.PanelGora.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelGora.Name = "PanelGora"
        Me.PanelGora.Padding = New System.Windows.Forms.Padding(8)
        Me.PanelGora.Size = New System.Drawing.Size(828, 31)
        Me.PanelGora.TabIndex = 0
        '
        'LabelWynik
        '
        Me.LabelWynik.AutoSize = True
        Me.LabelWynik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelWynik.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelWynik.Location = New System.Drawing.Point(8, 8)
        Me.LabelWynik.Name = "LabelWynik"
        Me.LabelWynik.Size = New System.Drawing.Size(44, 15)
        Me.LabelWynik.TabIndex = 0
        Me.LabelWynik.Text = "Wynik"
        '
        'PanelSrodek
        '
        Me.PanelSrodek.Controls.Add(Me.DataGridViewWynik)
        Me.PanelSrodek.Controls.Add(Me.LabelProszeCzekac)
        Me.PanelSrodek.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSrodek.Location = New System.Drawing.Point(0, 31)
        Me.PanelSrodek.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelSrodek.Name = "PanelSrodek"
        Me.PanelSrodek.Padding = New System.Windows.Forms.Padding(8)
        Me.PanelSrodek.Size = New System.Drawing.Size(828, 511)
        Me.PanelSrodek.TabIndex = 0
        '
        'DataGridViewWynik
        '
        Me.DataGridViewWynik.AllowUserToAddRows = False
        Me.DataGridViewWynik.AllowUserToDeleteRows = False
        Me.DataGridViewWynik.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridViewWynik.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewWynik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewWynik.Location = New System.Drawing.Point(8, 8)
        Me.DataGridViewWynik.Name = "DataGridViewWynik"
        Me.DataGridViewWynik.ReadOnly = True
        Me.DataGridViewWynik.RowHeadersVisible = False
        Me.DataGridViewWynik.Size = New System.Drawing.Size(812, 495)
        Me.DataGridViewWynik.TabIndex = 0
        '
        'LabelProszeCzekac
        '
        Me.LabelProszeCzekac.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabelProszeCzekac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelProszeCzekac.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelProszeCzekac.Location = New System.Drawing.Point(23, 17)
        Me.LabelProszeCzekac.Name = "LabelProszeCzekac"
        Me.LabelProszeCzekac.Size = New System.Drawing.Size(783, 476)
        Me.LabelProszeCzekac.TabIndex = 1
        Me.LabelProszeCzekac.Text = "Proszę czekać." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Trwa pobieranie danych..."
        Me.LabelProszeCzekac.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelDol
        '
        Me.PanelDol.Controls.Add(Me.ButDod)
        Me.PanelDol.Controls.Add(Me.ButOk)
        Me.PanelDol.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDol.Location = New System.Drawing.Point(0, 542)
        Me.PanelDol.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelDol.Name = "PanelDol"
        Me.PanelDol.Padding = New System.Windows.Forms.Padding(8)
        Me.PanelDol.Size = New System.Drawing.Size(828, 44)
        Me.PanelDol.TabIndex = 0
        '
        'ButDod
        '
        Me.ButDod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButDod.Location = New System.Drawing.Point(565, 11)
        Me.ButDod.Name = "ButDod"
        Me.ButDod.Size = New System.Drawing.Size(158, 23)
        Me.ButDod.TabIndex = 0
        Me.ButDod.Text = "Pokaż wszystkie pozycje"
        Me.ButDod.UseVisualStyleBackColor = True
        Me.ButDod.Visible = False
        '
        'ButOk
        '
        Me.ButOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButOk.Location = New System.Drawing.Point(729, 11)
        Me.ButOk.Name = "ButOk"
        Me.ButOk.Size = New System.Drawing.Size(77, 23)
        Me.ButOk.TabIndex = 0
        Me.ButOk.Text = "OK"
        Me.ButOk.UseVisualStyleBackColor = True
        '
        'FormWynikSQL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(828, 586)
        Me.Controls.Add(Me.PanelSrodek)
        Me.Controls.Add(Me.PanelDol)
        Me.Controls.Add(Me.PanelGora)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(360, 180)
        Me.Name = "FormWynikSQL"
        Me.Text = "Wynik zapytania SQL"
        Me.PanelGora.ResumeLayout(False)
        Me.PanelGora.PerformLayout()
        Me.PanelSrodek.ResumeLayout(False)
        CType(Me.DataGridViewWynik, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDol.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelGora As Panel
    Friend WithEvents LabelWynik As Label
    Friend WithEvents PanelSrodek As Panel
    Friend WithEvents DataGridViewWynik As DataGridView
    Friend WithEvents PanelDol As Panel
    Friend WithEvents ButOk As Button
    Friend WithEvents ButDod As Button
    Friend WithEvents LabelProszeCzekac As Label
End Class
