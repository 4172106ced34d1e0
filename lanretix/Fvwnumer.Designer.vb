<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Fvwnumer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fvwnumer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.txtnr = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtkurs = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Combo_waluta = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.uwaga = New System.Windows.Forms.RichTextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.ckur = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cdata = New System.Windows.Forms.DateTimePicker
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbank = New System.Windows.Forms.ComboBox
        Me.lt9 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ctabela = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(308, 207)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "&Anuluj"
        '
        'txtnr
        '
        Me.txtnr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtnr.Location = New System.Drawing.Point(222, 22)
        Me.txtnr.MaxLength = 25
        Me.txtnr.Name = "txtnr"
        Me.txtnr.Size = New System.Drawing.Size(211, 21)
        Me.txtnr.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(204, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Podaj numer faktury wewnętrznej:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(203, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Podaj kurs waluty dla fakt. wewn.:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(212, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "1"
        '
        'txtkurs
        '
        Me.txtkurs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtkurs.Location = New System.Drawing.Point(323, 55)
        Me.txtkurs.MaxLength = 25
        Me.txtkurs.Name = "txtkurs"
        Me.txtkurs.Size = New System.Drawing.Size(70, 21)
        Me.txtkurs.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(399, 57)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "zł"
        '
        'Combo_waluta
        '
        Me.Combo_waluta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_waluta.FormattingEnabled = True
        Me.Combo_waluta.Location = New System.Drawing.Point(233, 54)
        Me.Combo_waluta.Name = "Combo_waluta"
        Me.Combo_waluta.Size = New System.Drawing.Size(65, 21)
        Me.Combo_waluta.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.Location = New System.Drawing.Point(304, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "="
        '
        'uwaga
        '
        Me.uwaga.BackColor = System.Drawing.SystemColors.Control
        Me.uwaga.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.uwaga.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.uwaga.Location = New System.Drawing.Point(16, 196)
        Me.uwaga.Name = "uwaga"
        Me.uwaga.ReadOnly = True
        Me.uwaga.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.uwaga.Size = New System.Drawing.Size(271, 56)
        Me.uwaga.TabIndex = 17
        Me.uwaga.Text = "Uwaga ! Faktura oryginalnie wystawiona w PLN. Zmieniony kurs będzie służył tylko d" & _
            "o umieszczenia informacji w stopce faktury."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label6.Location = New System.Drawing.Point(13, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(126, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Wczytaj kurs waluty:"
        '
        'ckur
        '
        Me.ckur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ckur.FormattingEnabled = True
        Me.ckur.Items.AddRange(New Object() {"sprzedaży", "średni", "zakupu"})
        Me.ckur.Location = New System.Drawing.Point(145, 91)
        Me.ckur.Name = "ckur"
        Me.ckur.Size = New System.Drawing.Size(121, 21)
        Me.ckur.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.Location = New System.Drawing.Point(272, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "z dnia: "
        '
        'cdata
        '
        Me.cdata.CausesValidation = False
        Me.cdata.Checked = False
        Me.cdata.CustomFormat = "dd-MM-yyyy"
        Me.cdata.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.cdata.Location = New System.Drawing.Point(323, 91)
        Me.cdata.Name = "cdata"
        Me.cdata.Size = New System.Drawing.Size(85, 20)
        Me.cdata.TabIndex = 11
        Me.cdata.Value = New Date(2005, 1, 1, 0, 0, 0, 0)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "W banku:"
        '
        'cbank
        '
        Me.cbank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbank.FormattingEnabled = True
        Me.cbank.Location = New System.Drawing.Point(145, 120)
        Me.cbank.Name = "cbank"
        Me.cbank.Size = New System.Drawing.Size(121, 21)
        Me.cbank.TabIndex = 13
        '
        'lt9
        '
        Me.lt9.AutoSize = True
        Me.lt9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lt9.ForeColor = System.Drawing.Color.Red
        Me.lt9.Location = New System.Drawing.Point(272, 122)
        Me.lt9.Name = "lt9"
        Me.lt9.Size = New System.Drawing.Size(191, 13)
        Me.lt9.TabIndex = 14
        Me.lt9.Text = "Brak kursu waluty na dany dzień"
        Me.lt9.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label9.Location = New System.Drawing.Point(13, 148)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(132, 16)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Tabela Kursu Banku:"
        '
        'ctabela
        '
        Me.ctabela.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ctabela.Location = New System.Drawing.Point(145, 148)
        Me.ctabela.MaxLength = 25
        Me.ctabela.Name = "ctabela"
        Me.ctabela.Size = New System.Drawing.Size(288, 21)
        Me.ctabela.TabIndex = 16
        '
        'Fvwnumer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 264)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ctabela)
        Me.Controls.Add(Me.lt9)
        Me.Controls.Add(Me.cbank)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cdata)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ckur)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.uwaga)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Combo_waluta)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtkurs)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtnr)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Fvwnumer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Podaj numer faktury wewnętrznej"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtnr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtkurs As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Combo_waluta As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents uwaga As System.Windows.Forms.RichTextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ckur As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cdata As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbank As System.Windows.Forms.ComboBox
    Friend WithEvents lt9 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ctabela As System.Windows.Forms.TextBox

End Class
