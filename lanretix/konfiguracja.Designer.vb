<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class konfiguracja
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(konfiguracja))
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tx_login = New System.Windows.Forms.TextBox
        Me.tx_haslo = New System.Windows.Forms.TextBox
        Me.tx_serwer = New System.Windows.Forms.TextBox
        Me.Zapisz_konfig = New System.Windows.Forms.Button
        Me.bt_anuluj = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.bt_zaloguj = New System.Windows.Forms.Button
        Me.pdm = New System.Windows.Forms.DataGridView
        Me.winauth = New System.Windows.Forms.CheckBox
        Me.txl2 = New System.Windows.Forms.Label
        Me.txlc = New System.Windows.Forms.ComboBox
        Me.txl1 = New System.Windows.Forms.Label
        Me.txl3 = New System.Windows.Forms.Label
        Me.txlw = New System.Windows.Forms.ComboBox
        Me.txl4 = New System.Windows.Forms.Label
        Me.txl6 = New System.Windows.Forms.Label
        Me.txl5 = New System.Windows.Forms.Label
        Me.pb1 = New System.Windows.Forms.ProgressBar
        CType(Me.pdm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Hasło:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Login:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Serwer SQL:"
        '
        'tx_login
        '
        Me.tx_login.Location = New System.Drawing.Point(150, 44)
        Me.tx_login.MaxLength = 50
        Me.tx_login.Name = "tx_login"
        Me.tx_login.Size = New System.Drawing.Size(189, 20)
        Me.tx_login.TabIndex = 3
        '
        'tx_haslo
        '
        Me.tx_haslo.Location = New System.Drawing.Point(150, 69)
        Me.tx_haslo.MaxLength = 50
        Me.tx_haslo.Name = "tx_haslo"
        Me.tx_haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_haslo.Size = New System.Drawing.Size(189, 20)
        Me.tx_haslo.TabIndex = 5
        Me.tx_haslo.UseSystemPasswordChar = True
        '
        'tx_serwer
        '
        Me.tx_serwer.BackColor = System.Drawing.SystemColors.Window
        Me.tx_serwer.Location = New System.Drawing.Point(150, 19)
        Me.tx_serwer.MaxLength = 255
        Me.tx_serwer.Name = "tx_serwer"
        Me.tx_serwer.Size = New System.Drawing.Size(364, 20)
        Me.tx_serwer.TabIndex = 1
        '
        'Zapisz_konfig
        '
        Me.Zapisz_konfig.Location = New System.Drawing.Point(113, 322)
        Me.Zapisz_konfig.Name = "Zapisz_konfig"
        Me.Zapisz_konfig.Size = New System.Drawing.Size(129, 30)
        Me.Zapisz_konfig.TabIndex = 15
        Me.Zapisz_konfig.Text = "&Zapisz ustawienia"
        Me.Zapisz_konfig.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Location = New System.Drawing.Point(385, 322)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(129, 30)
        Me.bt_anuluj.TabIndex = 16
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Dostępne podmioty:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.Location = New System.Drawing.Point(32, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Wybierz:"
        '
        'bt_zaloguj
        '
        Me.bt_zaloguj.Location = New System.Drawing.Point(385, 54)
        Me.bt_zaloguj.Name = "bt_zaloguj"
        Me.bt_zaloguj.Size = New System.Drawing.Size(129, 30)
        Me.bt_zaloguj.TabIndex = 7
        Me.bt_zaloguj.Text = "Za&loguj do serwera"
        Me.bt_zaloguj.UseVisualStyleBackColor = True
        '
        'pdm
        '
        Me.pdm.AllowUserToAddRows = False
        Me.pdm.AllowUserToDeleteRows = False
        Me.pdm.AllowUserToResizeColumns = False
        Me.pdm.AllowUserToResizeRows = False
        Me.pdm.BackgroundColor = System.Drawing.SystemColors.Control
        Me.pdm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pdm.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.pdm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pdm.ColumnHeadersVisible = False
        Me.pdm.GridColor = System.Drawing.SystemColors.ControlLight
        Me.pdm.Location = New System.Drawing.Point(113, 141)
        Me.pdm.MultiSelect = False
        Me.pdm.Name = "pdm"
        Me.pdm.ReadOnly = True
        Me.pdm.RowHeadersVisible = False
        Me.pdm.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.pdm.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.pdm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.pdm.ShowCellErrors = False
        Me.pdm.ShowCellToolTips = False
        Me.pdm.ShowEditingIcon = False
        Me.pdm.ShowRowErrors = False
        Me.pdm.Size = New System.Drawing.Size(401, 150)
        Me.pdm.TabIndex = 10
        '
        'winauth
        '
        Me.winauth.AutoSize = True
        Me.winauth.Location = New System.Drawing.Point(150, 95)
        Me.winauth.Name = "winauth"
        Me.winauth.Size = New System.Drawing.Size(169, 17)
        Me.winauth.TabIndex = 6
        Me.winauth.Text = "&Włącz autentykację Windows"
        Me.winauth.UseVisualStyleBackColor = True
        '
        'txl2
        '
        Me.txl2.AutoSize = True
        Me.txl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl2.Location = New System.Drawing.Point(18, 313)
        Me.txl2.Name = "txl2"
        Me.txl2.Size = New System.Drawing.Size(50, 15)
        Me.txl2.TabIndex = 12
        Me.txl2.Text = "fakturze"
        '
        'txlc
        '
        Me.txlc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txlc.DropDownWidth = 450
        Me.txlc.FormattingEnabled = True
        Me.txlc.Items.AddRange(New Object() {"Sprzedawca: podmiot zagraniczny, nabywca: podmiot polski - wystawca fakt. wewn.", "Sprzedawca i nabywca: podmiot polski - wystawca fakt. wewnętrznej"})
        Me.txlc.Location = New System.Drawing.Point(113, 307)
        Me.txlc.Name = "txlc"
        Me.txlc.Size = New System.Drawing.Size(401, 21)
        Me.txlc.TabIndex = 14
        '
        'txl1
        '
        Me.txl1.AutoSize = True
        Me.txl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl1.Location = New System.Drawing.Point(18, 298)
        Me.txl1.Name = "txl1"
        Me.txl1.Size = New System.Drawing.Size(95, 15)
        Me.txl1.TabIndex = 11
        Me.txl1.Text = "Sprzedawca na "
        '
        'txl3
        '
        Me.txl3.AutoSize = True
        Me.txl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl3.Location = New System.Drawing.Point(18, 328)
        Me.txl3.Name = "txl3"
        Me.txl3.Size = New System.Drawing.Size(79, 15)
        Me.txl3.TabIndex = 13
        Me.txl3.Text = "wewnętrznej:"
        '
        'txlw
        '
        Me.txlw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txlw.DropDownWidth = 450
        Me.txlw.FormattingEnabled = True
        Me.txlw.Items.AddRange(New Object() {"Tabelka VAT: Jak Subiekt GT: Netto, Vat i Brutto liczone w walucie a potem przeliczane na PLN", "Tabelka VAT: Netto w walucie przeliczane na PLN, a potem od PLN liczony VAT i brutto"})
        Me.txlw.Location = New System.Drawing.Point(113, 371)
        Me.txlw.Name = "txlw"
        Me.txlw.Size = New System.Drawing.Size(401, 21)
        Me.txlw.TabIndex = 17
        '
        'txl4
        '
        Me.txl4.AutoSize = True
        Me.txl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl4.Location = New System.Drawing.Point(15, 359)
        Me.txl4.Name = "txl4"
        Me.txl4.Size = New System.Drawing.Size(94, 15)
        Me.txl4.TabIndex = 18
        Me.txl4.Text = "Sposób liczenia"
        '
        'txl6
        '
        Me.txl6.AutoSize = True
        Me.txl6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl6.Location = New System.Drawing.Point(15, 389)
        Me.txl6.Name = "txl6"
        Me.txl6.Size = New System.Drawing.Size(76, 15)
        Me.txl6.TabIndex = 19
        Me.txl6.Text = "wewnętrznej"
        '
        'txl5
        '
        Me.txl5.AutoSize = True
        Me.txl5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txl5.Location = New System.Drawing.Point(15, 374)
        Me.txl5.Name = "txl5"
        Me.txl5.Size = New System.Drawing.Size(42, 15)
        Me.txl5.TabIndex = 20
        Me.txl5.Text = "faktury"
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(385, 95)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(129, 10)
        Me.pb1.Step = 1
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 21
        Me.pb1.Visible = False
        '
        'konfiguracja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 379)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.txl5)
        Me.Controls.Add(Me.txl6)
        Me.Controls.Add(Me.txl4)
        Me.Controls.Add(Me.txlw)
        Me.Controls.Add(Me.txl3)
        Me.Controls.Add(Me.txl1)
        Me.Controls.Add(Me.txlc)
        Me.Controls.Add(Me.txl2)
        Me.Controls.Add(Me.winauth)
        Me.Controls.Add(Me.pdm)
        Me.Controls.Add(Me.bt_zaloguj)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tx_login)
        Me.Controls.Add(Me.tx_haslo)
        Me.Controls.Add(Me.tx_serwer)
        Me.Controls.Add(Me.Zapisz_konfig)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "konfiguracja"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        CType(Me.pdm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tx_login As System.Windows.Forms.TextBox
    Friend WithEvents tx_haslo As System.Windows.Forms.TextBox
    Friend WithEvents tx_serwer As System.Windows.Forms.TextBox
    Friend WithEvents Zapisz_konfig As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents bt_zaloguj As System.Windows.Forms.Button
    Friend WithEvents pdm As System.Windows.Forms.DataGridView
    Friend WithEvents winauth As System.Windows.Forms.CheckBox
    Friend WithEvents txl2 As System.Windows.Forms.Label
    Friend WithEvents txlc As System.Windows.Forms.ComboBox
    Friend WithEvents txl1 As System.Windows.Forms.Label
    Friend WithEvents txl3 As System.Windows.Forms.Label
    Friend WithEvents txlw As System.Windows.Forms.ComboBox
    Friend WithEvents txl4 As System.Windows.Forms.Label
    Friend WithEvents txl6 As System.Windows.Forms.Label
    Friend WithEvents txl5 As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
End Class
