Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private pozycja_poprzednia As Integer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DaneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_zmienpdm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_konfiguracja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_drukuj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_preview = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstrukcjaObsługiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_oprg = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dt2 = New System.Windows.Forms.DateTimePicker()
        Me.dt1 = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.mgx_combo = New System.Windows.Forms.ComboBox()
        Me.dane = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.werdem = New System.Windows.Forms.Label()
        Me.Odswiez = New System.Windows.Forms.LinkLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.menu_koszty_dodatkowe = New System.Windows.Forms.ToolStripMenuItem()
        Me.bt_przelicz = New System.Windows.Forms.Button()
        Me.druk_fakt = New System.Windows.Forms.Button()
        Me.bt_excel = New System.Windows.Forms.Button()
        Me.bt_end = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DaneToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(979, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DaneToolStripMenuItem
        '
        Me.DaneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_zmienpdm, Me.mnu_konfiguracja, Me.ToolStripSeparator1, Me.menu_koszty_dodatkowe, Me.ToolStripSeparator4, Me.mnu_drukuj, Me.mnu_preview, Me.ToolStripSeparator2, Me.mnu_exit})
        Me.DaneToolStripMenuItem.Name = "DaneToolStripMenuItem"
        Me.DaneToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DaneToolStripMenuItem.Text = "&Dane"
        '
        'mnu_zmienpdm
        '
        Me.mnu_zmienpdm.Name = "mnu_zmienpdm"
        Me.mnu_zmienpdm.Size = New System.Drawing.Size(261, 22)
        Me.mnu_zmienpdm.Text = "&Zmień podmiot"
        '
        'mnu_konfiguracja
        '
        Me.mnu_konfiguracja.Name = "mnu_konfiguracja"
        Me.mnu_konfiguracja.Size = New System.Drawing.Size(261, 22)
        Me.mnu_konfiguracja.Text = "&Konfiguracja"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(258, 6)
        '
        'mnu_drukuj
        '
        Me.mnu_drukuj.Name = "mnu_drukuj"
        Me.mnu_drukuj.Size = New System.Drawing.Size(261, 22)
        Me.mnu_drukuj.Text = "&Drukuj"
        '
        'mnu_preview
        '
        Me.mnu_preview.Name = "mnu_preview"
        Me.mnu_preview.Size = New System.Drawing.Size(261, 22)
        Me.mnu_preview.Text = "&Podgląd wydruku"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(258, 6)
        '
        'mnu_exit
        '
        Me.mnu_exit.Name = "mnu_exit"
        Me.mnu_exit.Size = New System.Drawing.Size(261, 22)
        Me.mnu_exit.Text = "&Wyjście"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstrukcjaObsługiToolStripMenuItem, Me.ToolStripSeparator3, Me.mnu_oprg})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "&Pomoc"
        '
        'InstrukcjaObsługiToolStripMenuItem
        '
        Me.InstrukcjaObsługiToolStripMenuItem.Name = "InstrukcjaObsługiToolStripMenuItem"
        Me.InstrukcjaObsługiToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.InstrukcjaObsługiToolStripMenuItem.Text = "&Instrukcja obsługi"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(164, 6)
        '
        'mnu_oprg
        '
        Me.mnu_oprg.Name = "mnu_oprg"
        Me.mnu_oprg.Size = New System.Drawing.Size(167, 22)
        Me.mnu_oprg.Text = "&O programie"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label15.Location = New System.Drawing.Point(255, 64)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(61, 15)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Data do:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(60, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 15)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Data od:"
        '
        'dt2
        '
        Me.dt2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dt2.Location = New System.Drawing.Point(330, 64)
        Me.dt2.Name = "dt2"
        Me.dt2.Size = New System.Drawing.Size(81, 20)
        Me.dt2.TabIndex = 7
        '
        'dt1
        '
        Me.dt1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dt1.Location = New System.Drawing.Point(135, 64)
        Me.dt1.Name = "dt1"
        Me.dt1.Size = New System.Drawing.Size(83, 20)
        Me.dt1.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(515, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Magazyn:"
        '
        'mgx_combo
        '
        Me.mgx_combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mgx_combo.FormattingEnabled = True
        Me.mgx_combo.Location = New System.Drawing.Point(600, 64)
        Me.mgx_combo.Name = "mgx_combo"
        Me.mgx_combo.Size = New System.Drawing.Size(291, 21)
        Me.mgx_combo.TabIndex = 9
        '
        'dane
        '
        Me.dane.AllowUserToAddRows = False
        Me.dane.AllowUserToDeleteRows = False
        Me.dane.AllowUserToResizeColumns = False
        Me.dane.AllowUserToResizeRows = False
        Me.dane.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dane.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dane.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dane.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dane.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dane.Location = New System.Drawing.Point(31, 125)
        Me.dane.MultiSelect = False
        Me.dane.Name = "dane"
        Me.dane.ReadOnly = True
        Me.dane.RowHeadersVisible = False
        Me.dane.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dane.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dane.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dane.ShowCellErrors = False
        Me.dane.ShowEditingIcon = False
        Me.dane.ShowRowErrors = False
        Me.dane.Size = New System.Drawing.Size(913, 442)
        Me.dane.TabIndex = 12
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'werdem
        '
        Me.werdem.AutoSize = True
        Me.werdem.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.werdem.ForeColor = System.Drawing.Color.Red
        Me.werdem.Location = New System.Drawing.Point(655, 24)
        Me.werdem.Name = "werdem"
        Me.werdem.Size = New System.Drawing.Size(180, 25)
        Me.werdem.TabIndex = 11
        Me.werdem.Text = "WERSJA DEMO"
        '
        'Odswiez
        '
        Me.Odswiez.AutoSize = True
        Me.Odswiez.Location = New System.Drawing.Point(793, 98)
        Me.Odswiez.Name = "Odswiez"
        Me.Odswiez.Size = New System.Drawing.Size(98, 13)
        Me.Odswiez.TabIndex = 10
        Me.Odswiez.TabStop = True
        Me.Odswiez.Text = "Odśwież listę faktur"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(258, 6)
        '
        'menu_koszty_dodatkowe
        '
        Me.menu_koszty_dodatkowe.Name = "menu_koszty_dodatkowe"
        Me.menu_koszty_dodatkowe.Size = New System.Drawing.Size(261, 22)
        Me.menu_koszty_dodatkowe.Text = "&Przelicz fakturę o koszty dodatkowe"
        '
        'bt_przelicz
        '
        Me.bt_przelicz.Image = CType(resources.GetObject("bt_przelicz.Image"), System.Drawing.Image)
        Me.bt_przelicz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_przelicz.Location = New System.Drawing.Point(484, 599)
        Me.bt_przelicz.Name = "bt_przelicz"
        Me.bt_przelicz.Size = New System.Drawing.Size(213, 30)
        Me.bt_przelicz.TabIndex = 2
        Me.bt_przelicz.Text = "&Przelicz fakturę o koszty dodatkowe"
        Me.bt_przelicz.UseVisualStyleBackColor = True
        '
        'druk_fakt
        '
        Me.druk_fakt.Image = Global.lanretix.My.Resources.Resources.Print_16x16
        Me.druk_fakt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.druk_fakt.Location = New System.Drawing.Point(63, 599)
        Me.druk_fakt.Name = "druk_fakt"
        Me.druk_fakt.Size = New System.Drawing.Size(145, 30)
        Me.druk_fakt.TabIndex = 0
        Me.druk_fakt.Text = "D&rukuj fakturę"
        Me.druk_fakt.UseVisualStyleBackColor = True
        '
        'bt_excel
        '
        Me.bt_excel.Image = CType(resources.GetObject("bt_excel.Image"), System.Drawing.Image)
        Me.bt_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_excel.Location = New System.Drawing.Point(258, 599)
        Me.bt_excel.Name = "bt_excel"
        Me.bt_excel.Size = New System.Drawing.Size(168, 30)
        Me.bt_excel.TabIndex = 1
        Me.bt_excel.Text = "&Generuj fakturę w Excel"
        Me.bt_excel.UseVisualStyleBackColor = True
        '
        'bt_end
        '
        Me.bt_end.Image = CType(resources.GetObject("bt_end.Image"), System.Drawing.Image)
        Me.bt_end.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_end.Location = New System.Drawing.Point(746, 599)
        Me.bt_end.Name = "bt_end"
        Me.bt_end.Size = New System.Drawing.Size(145, 30)
        Me.bt_end.TabIndex = 3
        Me.bt_end.Text = "&Wyjście"
        Me.bt_end.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(979, 666)
        Me.Controls.Add(Me.bt_przelicz)
        Me.Controls.Add(Me.Odswiez)
        Me.Controls.Add(Me.werdem)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.dt2)
        Me.Controls.Add(Me.dt1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.mgx_combo)
        Me.Controls.Add(Me.dane)
        Me.Controls.Add(Me.druk_fakt)
        Me.Controls.Add(Me.bt_excel)
        Me.Controls.Add(Me.bt_end)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Faktura wewnętrzna dla Subiekta GT"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_excel As System.Windows.Forms.Button
    Friend WithEvents bt_end As System.Windows.Forms.Button
    Friend WithEvents druk_fakt As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DaneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PomocToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_oprg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_konfiguracja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents dt2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dt1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mgx_combo As System.Windows.Forms.ComboBox
    Private WithEvents dane As System.Windows.Forms.DataGridView
    Friend WithEvents mnu_drukuj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_preview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnu_zmienpdm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents werdem As System.Windows.Forms.Label
    Friend WithEvents Odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents InstrukcjaObsługiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bt_przelicz As System.Windows.Forms.Button
    Friend WithEvents menu_koszty_dodatkowe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator

End Class
