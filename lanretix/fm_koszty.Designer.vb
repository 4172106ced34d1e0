<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_koszty
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_koszty))
        Me.bt_przelicz = New System.Windows.Forms.Button
        Me.bt_anuluj = New System.Windows.Forms.Button
        Me.cb_waluta = New System.Windows.Forms.ComboBox
        Me.rb_koszty_wartosc = New System.Windows.Forms.RadioButton
        Me.rb_koszty_ilosc = New System.Windows.Forms.RadioButton
        Me.tx_wartpsc = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lb_kwota_dok = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'bt_przelicz
        '
        Me.bt_przelicz.Image = My.Resources.Resources.Check_16x16
        Me.bt_przelicz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_przelicz.Location = New System.Drawing.Point(148, 193)
        Me.bt_przelicz.Name = "bt_przelicz"
        Me.bt_przelicz.Size = New System.Drawing.Size(136, 28)
        Me.bt_przelicz.TabIndex = 3
        Me.bt_przelicz.Text = "Przelicz fakturę"
        Me.bt_przelicz.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Image = My.Resources.Resources.Delete_16x16
        Me.bt_anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_anuluj.Location = New System.Drawing.Point(405, 193)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(136, 28)
        Me.bt_anuluj.TabIndex = 4
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'cb_waluta
        '
        Me.cb_waluta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_waluta.FormattingEnabled = True
        Me.cb_waluta.Location = New System.Drawing.Point(392, 136)
        Me.cb_waluta.Name = "cb_waluta"
        Me.cb_waluta.Size = New System.Drawing.Size(61, 21)
        Me.cb_waluta.TabIndex = 1
        '
        'rb_koszty_wartosc
        '
        Me.rb_koszty_wartosc.AutoSize = True
        Me.rb_koszty_wartosc.Checked = True
        Me.rb_koszty_wartosc.Location = New System.Drawing.Point(33, 64)
        Me.rb_koszty_wartosc.Name = "rb_koszty_wartosc"
        Me.rb_koszty_wartosc.Size = New System.Drawing.Size(318, 17)
        Me.rb_koszty_wartosc.TabIndex = 6
        Me.rb_koszty_wartosc.TabStop = True
        Me.rb_koszty_wartosc.Text = "Powiększ pozycje o koszty proporcjonalnie do wartości pozycji"
        Me.rb_koszty_wartosc.UseVisualStyleBackColor = True
        '
        'rb_koszty_ilosc
        '
        Me.rb_koszty_ilosc.AutoSize = True
        Me.rb_koszty_ilosc.Location = New System.Drawing.Point(33, 87)
        Me.rb_koszty_ilosc.Name = "rb_koszty_ilosc"
        Me.rb_koszty_ilosc.Size = New System.Drawing.Size(302, 17)
        Me.rb_koszty_ilosc.TabIndex = 7
        Me.rb_koszty_ilosc.Text = "Powiększ pozycje o koszty proporcjonalnie do ilości pozycji"
        Me.rb_koszty_ilosc.UseVisualStyleBackColor = True
        '
        'tx_wartpsc
        '
        Me.tx_wartpsc.Location = New System.Drawing.Point(286, 136)
        Me.tx_wartpsc.MaxLength = 13
        Me.tx_wartpsc.Name = "tx_wartpsc"
        Me.tx_wartpsc.Size = New System.Drawing.Size(100, 20)
        Me.tx_wartpsc.TabIndex = 0
        Me.tx_wartpsc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label1.Location = New System.Drawing.Point(31, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(686, 25)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Automatyczne powiększanie fakutry zakupu o koszty dodatkowe"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(247, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Podaj kwotę wartości netto kosztów dodatkowych:"
        '
        'lb_kwota_dok
        '
        Me.lb_kwota_dok.AutoSize = True
        Me.lb_kwota_dok.Location = New System.Drawing.Point(459, 139)
        Me.lb_kwota_dok.Name = "lb_kwota_dok"
        Me.lb_kwota_dok.Size = New System.Drawing.Size(170, 13)
        Me.lb_kwota_dok.TabIndex = 2
        Me.lb_kwota_dok.Text = "= w walucie dokumentu: 0.00 PLN"
        '
        'fm_koszty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(743, 237)
        Me.ControlBox = False
        Me.Controls.Add(Me.lb_kwota_dok)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tx_wartpsc)
        Me.Controls.Add(Me.rb_koszty_ilosc)
        Me.Controls.Add(Me.rb_koszty_wartosc)
        Me.Controls.Add(Me.cb_waluta)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_przelicz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_koszty"
        Me.Text = "Koszty dodatkowe do faktury"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_przelicz As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents cb_waluta As System.Windows.Forms.ComboBox
    Friend WithEvents rb_koszty_wartosc As System.Windows.Forms.RadioButton
    Friend WithEvents rb_koszty_ilosc As System.Windows.Forms.RadioButton
    Friend WithEvents tx_wartpsc As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lb_kwota_dok As System.Windows.Forms.Label
End Class
