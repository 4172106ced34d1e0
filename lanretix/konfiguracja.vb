Imports System.Xml
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.IO

''' <summary>
''' Dialog form that finds the SQL Server connection settings, lists the databases that qualify as
''' podmioty in Form1.podmioty, and lets the user pick one or edit the saved settings. Its Shared
''' helpers read and write values under the application's key in HKEY_CURRENT_USER, since every call
''' here passes False for HKLM. They also encode the stored password and turn a hex string into
''' characters.
''' </summary>
Public Class konfiguracja
    ''' <summary>
    ''' The five srv_* fields and pdm_idx hold a copy of Form1's connection state. tmp_konfig fills
    ''' them just before a podmiot is applied.
    ''' </summary>
    Public srv_login As String
    Public srv_pass As String
    Public srv_name As String
    Public srv_db As String
    Public srv_pdm As String
    ''' <summary>
    ''' Holds the header row that load_naglowek reads. It is cleared before each fill, so it holds
    ''' at most the rows of one query.
    ''' </summary>
    Public wzorce As New DataTable
    ''' <summary>
    ''' Row index into Form1.podmioty. ReadConfigKey sets it to 0, or to the row whose database name
    ''' matches the command line. tmp_konfig overwrites it from Form1.pdm_idx before
    ''' zrobic_po_wybraniu_podmiotu reads any row with it.
    ''' </summary>
    Public pdm_idx As Int16
    ''' <summary>
    ''' Dialog mode. 0 means the settings were found and the database list was loaded. 1 means the
    ''' settings are missing or listing failed, so the login controls are shown. 2 means the saved
    ''' settings are being edited. ReadConfigKey sets this on the dialog instance before ShowDialog,
    ''' and the event handlers branch on it.
    ''' </summary>
    Public konfig As Byte

    ''' <summary>
    ''' In mode 2 the two combo boxes map index 0 to False and any other index to True. These flags
    ''' go into Form1 and then into the registry through WriteConfigkey. In modes 0 and 1 the button
    ''' instead applies the selected row, and it refuses to close while no cell is current.
    ''' </summary>
    Private Sub Zapisz_konfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zapisz_konfig.Click
        If konfig = 2 Then
            If txlc.SelectedIndex = 0 Then
                Form1.sprzpdm = False
            Else
                Form1.sprzpdm = True
            End If
            If txlw.SelectedIndex = 0 Then
                Form1.sprzcen = False
            Else
                Form1.sprzcen = True
            End If
            WriteConfigkey()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' Or does not short-circuit, so all three tests run. CurrentCellAddress reports -1
            ' coordinates when no cell is current, which also covers an empty grid.
            If pdm.Rows.Count = 0 Or pdm.CurrentCellAddress.X = -1 Or pdm.CurrentCellAddress.Y = -1 Then
                ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 1)
                ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 5000)
            Else
                zrobic_po_wybraniu_podmiotu()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes a string laid out as a base character, three digit characters, then one pair of
    ''' characters per output character. Each digit is its character code minus the base code. For
    ''' example, with base code 65 and digit codes 65, 67 and 66 in positions 1 to 3, the count is
    ''' 0*100 + 1*10 + 2 = 12. That needs at least 12*2 + 4 = 28 characters. Each pair (a, b) yields
    ''' Chr(a - 32 + b - 32); for instance codes 33 and 97 give 1 + 65 = 66.
    ''' </summary>
    Public Function passdecodelic(ByVal ps As String) As String
        Dim ax As Int16
        Dim ay As Byte
        Dim az As Byte
        Dim at As Byte
        Dim dn As String = ""
        Dim inp As Byte
        Dim Random As New System.Random

        '2/6 sprawdzenie minimalnej wielPolksci hasla 
        If ps.Length < 4 Then Return ""

        'odczytanie wstepnych danych na temat hasla 
        inp = Asc(ps.Substring(0, 1))
        ' Position 1 carries the hundreds, position 3 the tens and position 2 the units of the
        ' count, all relative to the code of position 0.
        ay = Asc(ps.Substring(1, 1)) - inp 'literowa reprezentacja ilości haseł 0=65 - zatem ay jest wielkosci od 0 
        az = Asc(ps.Substring(3, 1)) - inp 'jw ale pozycje jedności 
        at = Asc(ps.Substring(2, 1)) - inp 'losowa liczba 

        'wyliczenie ilosci haseł  
        Dim ilehas As Byte = ay * 100 + az * 10 + at
        ' Pairs start right after the four header characters.
        ax = 4
        '1/6 sprawdzenie minimalnej wielPolksci hasla
        If ps.Length < ilehas * 2 + 4 Then Return ""

        ' The length test above guarantees the 2*ilehas characters this loop reads. A count of
        ' zero returns an empty string.
        While dn.Length < ilehas
            'odczytanie 1szego znaku paru 
            az = Asc(ps.Substring(ax, 1))
            at = Asc(ps.Substring(ax + 1, 1))

            inp = at - 32
            ay = az - 32 + inp 'obliczenie reszty 

            dn += Chr(ay)
            ax += 2
        End While

        Return dn
    End Function

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Follows a chain of three lookups over Form1.myConnection. The default template row of type
    ''' 111 with an empty computer name gives a template id. That template gives a report header id,
    ''' and the header id gives the header text. The text is stored in Form1.tx_naglowek_txt. Each
    ''' failed query shows a message and returns False. A blank pdm leaves Form1.tx_naglowek_txt
    ''' unchanged.
    ''' </summary>
    Private Function load_naglowek(ByVal pdm As String, ByVal tempn As Boolean) As Boolean
        Dim adapter As SqlDataAdapter
        Dim tab As DataTable
        Dim idn As Int16
        Dim idr As Int16 = 1
        Dim zawartosc As String

        If String.IsNullOrEmpty(pdm.Trim) = False Then
            ' Only the srv_db field is updated here. The queries themselves run on whatever
            ' database Form1.myConnection points at.
            srv_db = pdm.Trim

            adapter = New SqlDataAdapter("select * from wy_wzDomyslny where wzd_typ=111 and wzd_NazwaKomputera=''", Form1.myConnection)
            tab = New DataTable()
            Try
                adapter.Fill(tab)
                If tab.Rows.Count = 0 Then
                    MsgBox("Błąd ustawienia odczytu danych nagłówków brak danych")
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Błąd ustawienia odczytu danych nagłówków. Opis błędu: " & ex.Message)
                Return False
            End Try

            adapter.Dispose()
            ' Only the first default row is used, even if several match.
            idn = tab.Rows.Item(0)("wzd_WzorzecId")
            tab.Dispose()

            adapter = New SqlDataAdapter("select * from wy_wzorzec where wzw_id=" & idn.ToString.Trim, Form1.myConnection)
            tab = New DataTable()
            Try
                adapter.Fill(tab)
                If tab.Rows.Count = 0 Then
                    MsgBox("Błąd ustawienia odczytu danych nagłówków")
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Błąd ustawienia odczytu danych nagłówków. Opis błędu: " & ex.Message)
                adapter.Dispose()
                Return False
            End Try

            ' A null header id comes back as System.DBNull, not System.Int32. In that case no
            ' header query runs and the header becomes empty.
            If tab.Rows(0)("wzw_NaglowekRaportuId").GetType.ToString = "System.Int32" Then

                idr = tab.Rows.Item(0)("wzw_NaglowekRaportuId")
                adapter.Dispose()
                tab.Dispose()

                adapter = New SqlDataAdapter("select wngl_nazwa, wngl_tresc from wy_naglowek where wngl_typnaglowka=1 and wngl_id=" & idr.ToString.Trim, Form1.myConnection)
                ' Clearing first stops Fill from appending to rows left by an earlier call.
                wzorce.Clear()
                Try
                    adapter.Fill(wzorce)
                Catch ex As Exception
                    MsgBox("Błąd ustawienia odczytu danych nagłówków. Opis błędu: " & ex.Message)
                    Return False
                End Try
                adapter.Dispose()
                ' Removing CR here and turning LF into CRLF below makes both LF and CRLF text end
                ' as single CRLF breaks. For example, "a" CR LF "b" becomes "a" LF "b" and then
                ' "a" CR LF "b" again, with no doubled CR.
                zawartosc = If(wzorce.Rows.Count > 0, wzorce.Rows.Item(0)("wngl_Tresc").ToString.Replace(vbCr, ""), "")
            Else
                zawartosc = ""
            End If

            Form1.tx_naglowek_txt = zawartosc.Replace(vbLf, vbCrLf)
        End If
    End Function

    ''' <summary>
    ''' Copies Form1's connection values into this instance. zrobic_po_wybraniu_podmiotu relies on
    ''' this so that pdm_idx matches Form1.pdm_idx before rows are read.
    ''' </summary>
    Private Sub tmp_konfig()
        srv_login = Form1.srv_login
        srv_pass = Form1.srv_pass
        srv_name = Form1.srv_name
        srv_db = Form1.srv_db
        srv_pdm = Form1.srv_pdm
        pdm_idx = Form1.pdm_idx

    End Sub

    ''' <summary>
    ''' Falls back to a vendor settings XML file when the registry holds no server. The file must
    ''' contain exactly one each of sql_server, auth_mode and sql_login. WINDOWS mode yields the
    ''' login "winauth" with an empty password and returns True. MIXED mode splits sql_login at the
    ''' first backslash. It returns True only when the login element has encrypted="0"; with
    ''' encrypted="1" it fills server and login but returns False.
    ''' </summary>
    Private Function set_param_xml(ByRef txs As String, ByRef txl As String, ByRef txh As String) As Boolean
        Dim ploc As String = ""
        Dim pcom As String = ""
        Dim pnod As String
        Dim mixuser As String
        Dim mixdoman As String
        Dim mixpass As String
        Dim resb As Boolean = False
        Dim plik_xmll As XmlNodeList()
        Dim plik_xml As XmlDocument
        mixdoman = ""
        mixpass = ""

        If File.Exists(Environment.GetEnvironmentVariable("ProgramFiles") & "\InsERT\InsERT GT\subiekt.xml") = True Then
            ploc = Environment.GetEnvironmentVariable("ProgramFiles") & "\InsERT\InsERT GT\subiekt.xml"
        End If

        ' The copy under common application data is checked second, so it wins when both files
        ' exist.
        pcom = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\InsERT\InsERT GT\Subiekt.xml"
        If File.Exists(pcom) = True Then
            ploc = pcom
        End If

        If String.IsNullOrEmpty(ploc) = True Then
            Return False
        Else
            plik_xml = New XmlDocument
            Try
                plik_xml.Load(ploc)
            Catch ex As Exception
                Return False
            End Try

            plik_xmll = Nothing

            ' The three node lists are kept in a fixed order: server, authentication mode, login.
            plik_xmll = {Nothing, Nothing, Nothing}
            Try
                plik_xmll(0) = plik_xml.GetElementsByTagName("sql_server")
                plik_xmll(1) = plik_xml.GetElementsByTagName("auth_mode")
                plik_xmll(2) = plik_xml.GetElementsByTagName("sql_login")
            Catch ex As Exception
                Return False
            End Try

            If plik_xmll(0).Count = 1 And plik_xmll(1).Count = 1 And plik_xmll(2).Count = 1 Then
                If plik_xmll(1)(0).InnerText = "WINDOWS" Then
                    txs = plik_xmll(0)(0).InnerText
                    txl = "winauth"
                    txh = ""
                    resb = True
                End If

                If plik_xmll(1)(0).InnerText = "MIXED" Then

                    ' OuterXml keeps the element's attributes, so the encrypted flag can be tested
                    ' as a plain substring. It matches only in the exact form encrypted="0" or
                    ' encrypted="1".
                    pcom = plik_xmll(2)(0).OuterXml
                    pnod = plik_xmll(2)(0).InnerText
                    ' The text before the first backslash goes to txl and the rest to txh. For
                    ' example, "sa\abc" gives "sa" and "abc". With no backslash the whole text is
                    ' taken and the second part becomes empty.
                    mixdoman = pnod.Split("\")(0)
                    If mixdoman.Length > 0 And mixdoman.Length + 1 < pnod.Length Then
                        mixuser = pnod.Substring(mixdoman.Length + 1)
                    End If
                    If String.IsNullOrEmpty(mixdoman) Then mixdoman = ""
                    If String.IsNullOrEmpty(mixuser) Then mixuser = ""

                    If pcom.Contains("encrypted=""0""") And mixdoman.Length > 0 Then
                        txs = plik_xmll(0)(0).InnerText
                        txl = mixdoman
                        txh = mixuser
                        resb = True
                    End If

                    If pcom.Contains("encrypted=""1""") And mixdoman.Length > 0 Then
                        txs = plik_xmll(0)(0).InnerText
                        txl = mixdoman
                        resb = False
                    End If
                End If
            End If
            Return resb
        End If
    End Function

    ''' <summary>
    ''' Main start-up routine. rodzaj 0 and 4 load settings and choose a podmiot, and any other
    ''' value opens the dialog in editing mode 2. For 4, a cancel or failure returns to the caller
    ''' instead of ending the application. Settings come from the registry, are overridden by a hex
    ''' session argument on the command line, and fall back to the XML file when the registry is
    ''' empty. After the choice it checks the database version and decides demo mode from
    ''' Form1.oknip.
    ''' </summary>
    Public Sub ReadConfigKey(ByVal rodzaj As Byte)
        Dim tx_srv As String
        Dim tx_log As String
        Dim tx_has As String
        Dim sprzpdm_txt As String
        Dim nrex() As String
        Dim uq As Int16
        Dim oknipn As Int16
        Dim wersja_bazy As Double
        Dim tryb As Byte
        Dim jest_serwer As Boolean = False
        Dim str As String()
        Dim argument As String
        Dim sesja As String
        ' Stays Nothing in command-line mode, where no dialog is shown. The final Dispose checks
        ' for that.
        Dim konfiguracja_loc As konfiguracja = Nothing
        If rodzaj = 4 Then
            tryb = 0
        Else
            tryb = rodzaj
        End If
        tx_srv = ""
        tx_log = ""
        tx_has = ""
        If tryb = 0 Then
            ' ReadRegKey returns "" for a missing value and also writes that value back as empty.
            tx_srv = ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "srv_name", "").Trim
            tx_log = ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "srv_login", "").Trim
            sprzpdm_txt = ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "sprzpdm", "").Trim
            Dim sprzcen_txt As String = ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "sprzcen", "").Trim
            ' The stored password is in the format produced by passcode and is decoded here.
            tx_has = passdecode(ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "srv_pass", "").Trim)

            If sprzpdm_txt.Trim = "T" Then
                Form1.sprzpdm = True
            Else
                Form1.sprzpdm = False
            End If

            If sprzcen_txt.Trim = "T" Then
                Form1.sprzcen = True
            Else
                Form1.sprzcen = False
            End If

            If Environment.GetCommandLineArgs.Length = 2 Then
                argument = Environment.GetCommandLineArgs.GetValue(1)

                ' The single argument must end with a fixed four-character marker. The rest must
                ' be hex; hex2str turns it into text whose fields are separated by Chr(254).
                If Strings.Right(argument, 4) = "TzG3" Then
                    sesja = hex2str(argument.Substring(0, argument.Length - 4))
                    If sesja.Trim.Length > 0 Then
                        str = sesja.Split(Chr(254))

                        ' Fields are read by position: 0 com_magid, 1 user id, 2 and 3 login and
                        ' password, 4 authentication flag, 5 database, 6 server, 7 SQL login, 8
                        ' encoded SQL password. Too few fields raise an index error. That sets
                        ' com_magid to -1 and com_dll to False, and values assigned before the
                        ' error keep their values.
                        Try
                            If IsNumeric(str(0)) Then Form1.com_magid = Val(str(0))
                            If IsNumeric(str(1)) Then
                                Try
                                    ' If storing the converted value fails, user id 1 is used
                                    ' instead.
                                    Form1.gt_usrid = Val(str(1))
                                Catch ex As Exception
                                    Form1.gt_usrid = 1
                                End Try
                            End If
                            Form1.gt_login = str(2)
                            Form1.gt_pass = str(3)
                            ' A flag of "1" selects integrated security. In that case fields 7 and
                            ' 8 are not read, so seven fields are enough.
                            If str(4) = "1" Then
                                Form1.com_sqllog = "winauth"
                                Form1.com_sqlpass = ""
                            Else
                                Form1.com_sqllog = str(7)
                                Form1.com_sqlpass = passdecode(str(8))
                            End If
                            Form1.com_sqlsrv = str(6)
                            Form1.com_sqldb = str(5)
                            Form1.com_dll = True
                        Catch ex As Exception
                            Form1.com_magid = -1
                            Form1.com_dll = False
                        End Try
                    End If
                End If
            End If

            ' Command-line settings take priority over the registry and always count as a found
            ' server.
            If Form1.com_dll = True Then
                tx_log = Form1.com_sqllog
                tx_srv = Form1.com_sqlsrv
                tx_has = Form1.com_sqlpass
                jest_serwer = True
            Else
                ' The XML file is consulted only when both the registry login and the registry
                ' server are empty.
                If tx_log.Length = 0 And tx_srv.Length = 0 And tx_srv.Length = 0 Then
                    jest_serwer = set_param_xml(tx_srv, tx_log, tx_has)
                Else
                    jest_serwer = True
                End If
            End If
        End If

        pdm_idx = 0
        oknipn = 0

        If tryb = 0 Then
            ' A server, a login ("winauth" counts) and a found server are all needed before
            ' databases are listed. podmiot_list refills Form1.podmioty. Any failure drops to mode
            ' 1, where the user logs in by hand.
            If tx_srv.Trim.Length >= 1 And tx_log.Trim.Length >= 1 And jest_serwer = True Then
                If podmiot_list(True, tx_srv, tx_log, tx_has) = True Then
                    konfig = 0
                Else
                    konfig = 1
                End If
            Else
                konfig = 1
            End If
        Else
            konfig = 2
        End If

        ' In command-line mode the database is matched against pd_licEmail, which podmiot_list
        ' overwrites with the database name. The match ignores case and the last matching row
        ' wins. With no match the application ends.
        If Form1.com_dll = True And konfig = 0 Then
            pdm_idx = -1
            For uq = 0 To Form1.podmioty.Rows.Count - 1
                If Form1.podmioty.Rows.Item(uq)("pd_licEmail").ToString.Trim.ToUpper = Form1.com_sqldb.Trim.ToUpper Then
                    pdm_idx = uq
                    Form1.pdm_idx = uq
                End If
            Next

            If pdm_idx < 0 Then
                blad("Nie znaleziono podmiotu, z którego uruchomiono program !", Nothing, Nothing, Nothing)
                End
            End If
            Form1.srv_name = Form1.com_sqlsrv
            Form1.srv_login = Form1.com_sqllog
            Form1.srv_pass = Form1.com_sqlpass
            Form1.srv_db = Form1.podmioty.Rows.Item(pdm_idx).Item(0).ToString().Trim.Replace(vbCr, "")
            Form1.srv_pdm = Form1.podmioty.Rows.Item(pdm_idx).Item(1).ToString().Trim.Replace(vbCr, "")
            zrobic_po_wybraniu_podmiotu()
        Else
            ' A second instance of this form is the dialog, with this one as its owner. The grid
            ' hides columns 0 and 2 to 10 and shows only the name column. That layout assumes the
            ' eleven columns returned by podmiot_list.
            konfiguracja_loc = New konfiguracja()
            konfiguracja_loc.pdm.BackgroundColor = System.Drawing.SystemColors.Control
            If Form1.podmioty.Rows.Count > 0 Then
                konfiguracja_loc.pdm.DataSource = Form1.podmioty
                konfiguracja_loc.pdm.Columns(0).Visible = False
                konfiguracja_loc.pdm.Columns(1).HeaderText = "Nazwa podmiotu"
                konfiguracja_loc.pdm.Columns(1).Width = 400
                konfiguracja_loc.pdm.Columns(2).Visible = False
                konfiguracja_loc.pdm.Columns(3).Visible = False
                konfiguracja_loc.pdm.Columns(4).Visible = False
                konfiguracja_loc.pdm.Columns(5).Visible = False
                konfiguracja_loc.pdm.Columns(6).Visible = False
                konfiguracja_loc.pdm.Columns(7).Visible = False
                konfiguracja_loc.pdm.Columns(8).Visible = False
                konfiguracja_loc.pdm.Columns(9).Visible = False
                konfiguracja_loc.pdm.Columns(10).Visible = False
            End If

            ' Mode 0: the connection is known, so the login controls are hidden. The server box is
            ' made read-only and borderless so it reads like a label.
            If konfig = 0 Then
                Form1.srv_name = tx_srv.Trim
                Form1.srv_login = tx_log.Trim
                Form1.srv_pass = tx_has.Trim
                konfiguracja_loc.Zapisz_konfig.Text = "&OK"
                konfiguracja_loc.bt_zaloguj.Visible = False
                konfiguracja_loc.tx_haslo.Visible = False
                konfiguracja_loc.tx_login.Visible = False
                konfiguracja_loc.Label4.Visible = False
                konfiguracja_loc.Label3.Visible = False
                konfiguracja_loc.tx_serwer.ReadOnly = True
                konfiguracja_loc.tx_serwer.TabStop = False

                konfiguracja_loc.tx_serwer.BackColor = SystemColors.Control
                konfiguracja_loc.tx_serwer.ForeColor = SystemColors.WindowText
                konfiguracja_loc.tx_serwer.Text = Form1.srv_name
                konfiguracja_loc.tx_serwer.Location = New System.Drawing.Point(150, 21)
                konfiguracja_loc.tx_serwer.BorderStyle = System.Windows.Forms.BorderStyle.None

                konfiguracja_loc.winauth.Visible = False

                konfiguracja_loc.txl1.Visible = False
                konfiguracja_loc.txl2.Visible = False
                konfiguracja_loc.txl3.Visible = False
                konfiguracja_loc.txlc.Visible = False
                konfiguracja_loc.txl4.Visible = False
                konfiguracja_loc.txl5.Visible = False
                konfiguracja_loc.txl6.Visible = False
                konfiguracja_loc.txlw.Visible = False
            End If
            ' Mode 1: OK stays disabled until bt_zaloguj_Click lists at least one podmiot.
            If konfig = 1 Then

                konfiguracja_loc.Zapisz_konfig.Text = "&OK"
                konfiguracja_loc.Zapisz_konfig.Enabled = False
                konfiguracja_loc.bt_zaloguj.Visible = True
                konfiguracja_loc.tx_haslo.Visible = True
                konfiguracja_loc.tx_login.Visible = True
                konfiguracja_loc.Label4.Visible = True
                konfiguracja_loc.Label3.Visible = True
                konfiguracja_loc.txl1.Visible = False
                konfiguracja_loc.txl2.Visible = False
                konfiguracja_loc.txl3.Visible = False
                konfiguracja_loc.txlc.Visible = False
                konfiguracja_loc.txl4.Visible = False
                konfiguracja_loc.txl5.Visible = False
                konfiguracja_loc.txl6.Visible = False
                konfiguracja_loc.txlw.Visible = False
                konfiguracja_loc.tx_serwer.ReadOnly = False
                konfiguracja_loc.tx_serwer.BackColor = SystemColors.Window
                konfiguracja_loc.tx_serwer.ForeColor = SystemColors.WindowText
                konfiguracja_loc.tx_serwer.TabStop = True
                konfiguracja_loc.tx_serwer.Text = tx_srv
                konfiguracja_loc.tx_login.Text = tx_log
                konfiguracja_loc.tx_haslo.Text = tx_has
                konfiguracja_loc.tx_serwer.Location = New System.Drawing.Point(150, 19)
                konfiguracja_loc.tx_serwer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            End If

            ' Mode 2: the fields are prefilled from Form1. A stored login of "winauth" is shown as
            ' a checked box with an empty login, matching what WriteConfigkey writes back.
            If konfig = 2 Then
                konfiguracja_loc.Zapisz_konfig.Text = "&Zapisz ustawienia"
                konfiguracja_loc.bt_zaloguj.Visible = True
                konfiguracja_loc.tx_haslo.Visible = True
                konfiguracja_loc.tx_login.Visible = True
                konfiguracja_loc.Label4.Visible = True
                konfiguracja_loc.Label3.Visible = True
                konfiguracja_loc.tx_serwer.ReadOnly = False
                konfiguracja_loc.tx_serwer.BackColor = SystemColors.Window
                konfiguracja_loc.tx_serwer.ForeColor = SystemColors.WindowText
                konfiguracja_loc.tx_serwer.Text = Form1.srv_name
                konfiguracja_loc.tx_serwer.TabStop = True
                If Form1.srv_login.Trim = "winauth" Then
                    konfiguracja_loc.tx_login.Text = ""
                    konfiguracja_loc.winauth.CheckState = CheckState.Checked
                Else
                    konfiguracja_loc.tx_login.Text = Form1.srv_login.Trim
                    konfiguracja_loc.winauth.CheckState = CheckState.Unchecked
                End If
                konfiguracja_loc.tx_haslo.Text = Form1.srv_pass

                konfiguracja_loc.tx_serwer.Location = New System.Drawing.Point(150, 19)
                konfiguracja_loc.tx_serwer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D

                konfiguracja_loc.txl1.Visible = True
                konfiguracja_loc.txl2.Visible = True
                konfiguracja_loc.txl3.Visible = True
                konfiguracja_loc.txlc.Visible = True

                konfiguracja_loc.txl4.Visible = True
                konfiguracja_loc.txl5.Visible = True
                konfiguracja_loc.txl6.Visible = True
                konfiguracja_loc.txlw.Visible = True

                ' The buttons go under the last caption and the form grows to hold them, from the
                ' controls' places as the form's font scaled them.
                konfiguracja_loc.Zapisz_konfig.Top = konfiguracja_loc.txl6.Bottom + 16
                konfiguracja_loc.bt_anuluj.Top = konfiguracja_loc.Zapisz_konfig.Top
                konfiguracja_loc.ClientSize = New System.Drawing.Size(konfiguracja_loc.ClientSize.Width, konfiguracja_loc.Zapisz_konfig.Bottom + 27)


                ' Combo index 1 stands for True and index 0 for False, the same mapping
                ' Zapisz_konfig_Click reads back.
                If Form1.sprzpdm = True Then
                    konfiguracja_loc.txlc.SelectedIndex = 1
                Else
                    konfiguracja_loc.txlc.SelectedIndex = 0
                End If

                If Form1.sprzcen = True Then
                    konfiguracja_loc.txlw.SelectedIndex = 1
                Else
                    konfiguracja_loc.txlw.SelectedIndex = 0
                End If

            End If

            ' The dialog's handlers branch on konfig, so the mode must be set before ShowDialog
            ' blocks.
            konfiguracja_loc.konfig = konfig
            konfiguracja_loc.ShowDialog(Me)

            ' In modes 0 and 1, OK without a current cell is rejected. In mode 2, OK continues
            ' without a selection.
            If konfiguracja_loc.DialogResult = Windows.Forms.DialogResult.OK Then
                If konfiguracja_loc.pdm.Rows.Count = 0 Or konfiguracja_loc.pdm.CurrentCellAddress.X = -1 Or konfiguracja_loc.pdm.CurrentCellAddress.Y = -1 Then
                    If konfig = 0 Or konfig = 1 Then
                        blad("Nie zaznaczono żadnego podmiotu", Nothing, Nothing, Nothing)
                        If rodzaj = 4 Then
                            konfiguracja_loc.Dispose()
                            Exit Sub
                        Else
                            End
                        End If
                    End If
                End If

            Else
                ' Cancelling or closing in modes 0 and 1 ends the application, unless rodzaj is 4.
                If konfig = 0 Or konfig = 1 Then
                    If rodzaj = 4 Then
                        konfiguracja_loc.Dispose()
                        Exit Sub
                    Else
                        Application.DoEvents()
                        End
                    End If
                End If
            End If
        End If

        ' Characters 2 to 5 of pd_Wersja are read as a number, so the value needs at least six
        ' characters. For example, "1.0100" gives 100 and is rejected, while "1.0101" gives 101.
        ' The value is read in every mode but checked only in modes 0 and 1.
        wersja_bazy = Val(Form1.podmioty.Rows.Item(Form1.pdm_idx).Item("pd_Wersja").ToString.Substring(2, 4))
        If konfig = 0 Or konfig = 1 Then
            If wersja_bazy <= 100 Then
                blad("Zbyt stara wersja bazy danych starsza niż 1.10", Nothing, Nothing, Nothing)
                If rodzaj = 4 Then
                    ' In command-line mode no dialog instance exists, so there is nothing to
                    ' dispose.
                    If Form1.com_dll = True Then
                        Exit Sub
                    Else
                        konfiguracja_loc.Dispose()
                        Exit Sub
                    End If
                Else
                    End
                End If
            End If

            Form1.werdem.Visible = False
            ' Form1.oknip is a comma-separated list. Demo mode is switched off only if one entry
            ' equals the chosen row's adr_nip after trimming and removing hyphens. For example,
            ' "123-45-67-890" matches "1234567890". A list of one character or less leaves the
            ' demo flag unchanged and the demo marker hidden.
            If Form1.oknip.Trim.Length > 1 Then
                nrex = Form1.oknip.Split(",")
                Form1.demo = True
                oknipn = 0
                While oknipn < nrex.Length
                    If nrex(oknipn).Trim.Replace("-", "") = Form1.podmioty.Rows.Item(Form1.pdm_idx).Item("adr_nip").ToString.Trim.Replace("-", "") Then
                        Form1.demo = False
                    End If
                    oknipn = oknipn + 1
                End While
                If Form1.demo = True Then
                    Form1.werdem.Visible = True
                    Dim txrr As String
                    ' For the one fixed value compared here, the sentence naming the allowed
                    ' number is left out of the message.
                    If Form1.oknip <> "111-111-11-11" Then
                        txrr = ". Bez ograniczeń program działa tylko z podmiotem o numerze NIP " & Form1.oknip
                    Else
                        txrr = ""
                    End If
                    blad("Uwaga pracujesz z wersją DEMO" & txrr & vbCr & vbCr & "Faktura w postaci drukowanej jest z pełnymi danymi, Faktura generowana w Excel jest w wersji demo pozbawiona części danych.", Nothing, Nothing, Nothing)
                Else
                    Form1.demo = False
                End If
            End If
            Form1.Text = "Faktura wewnętrzna dla Subiekta GT - " & Form1.podmioty.Rows.Item(Form1.pdm_idx).Item(1).ToString.Trim
        End If
        If konfiguracja_loc IsNot Nothing Then
            konfiguracja_loc.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns "" unless every character, after upper-casing, is 0 to 9 or A to F. Each pair of hex
    ''' digits becomes one character with that code. An odd trailing digit is dropped by the loop
    ''' bound; for example, "0A1" yields one character with code 10. An empty input returns "".
    ''' </summary>
    Public Shared Function hex2str(ByVal str As String) As String
        Dim py As Integer = 0
        Dim vb As Byte
        Dim str2 As String = ""
        Dim [char] As Char

        Dim pctest As String = str.ToUpper

        For Each [char] In pctest
            If (Asc([char]) < 48 Or Asc([char]) >= 58) And (Asc([char]) < 65 Or Asc([char]) >= 71) Then
                py = -1
                Exit For
            End If
        Next

        If py = 0 Then
            Try
                While py < str.Length - 1
                    vb = Byte.Parse(str.Substring(py, 2), Globalization.NumberStyles.HexNumber)

                    str2 = str2 & Chr(vb)
                    py = py + 2
                End While
            Catch ex As Exception
                str2 = ""
            End Try
        Else
            str2 = ""
        End If

        Return str2
    End Function

    ''' <summary>
    ''' Writes all five values even after one fails, and returns False if any write failed. A
    ''' checked winauth box stores the literal login "winauth", which podmiot_list turns into
    ''' integrated security. The password is stored through passcode.
    ''' </summary>
    Private Function WriteConfigkey() As Boolean
        Dim write_all_ok As Boolean = True

        If WriteRegKey(False, "srv_name", tx_serwer.Text.Trim) = False Then write_all_ok = False

        If WriteRegKey(False, "srv_login", IIf(winauth.CheckState = CheckState.Checked, "winauth", tx_login.Text.Trim)) = False Then write_all_ok = False
        If WriteRegKey(False, "srv_pass", passcode(tx_haslo.Text.Trim)) = False Then write_all_ok = False
        If WriteRegKey(False, "sprzpdm", IIf(Form1.sprzpdm = True, "T", "F")) = False Then write_all_ok = False
        If WriteRegKey(False, "sprzcen", IIf(Form1.sprzcen = True, "T", "F")) = False Then write_all_ok = False


        If write_all_ok = False Then MsgBox("Błąd zapisu do rejestru, klucz HKLM", MsgBoxStyle.Critical)

        Return write_all_ok

    End Function

    ''' <summary>
    ''' Creates every value the program reads, each empty, so later reads find them.
    ''' </summary>
    Public Function CreateRegKey() As Boolean
        Dim write_all_ok As Boolean = True

        If WriteRegKey(False, "srv_name", "") = False Then write_all_ok = False
        If WriteRegKey(False, "srv_login", "") = False Then write_all_ok = False
        If WriteRegKey(False, "srv_pass", "") = False Then write_all_ok = False
        If WriteRegKey(False, "sprzpdm", "") = False Then write_all_ok = False
        If WriteRegKey(False, "sprzcen", "") = False Then write_all_ok = False

        If write_all_ok = False Then blad("Błąd zapisu do rejestru, klucz HKLM", Nothing, Nothing, Nothing)

        Return write_all_ok

    End Function

    ''' <summary>
    ''' Stores the settings that came from the command line. The password is re-encoded with
    ''' passcode, because ReadConfigKey decodes it again on the next start.
    ''' </summary>
    Public Function CreateRegKeyCom() As Boolean
        Dim write_all_ok As Boolean = True

        If WriteRegKey(False, "srv_name", Form1.com_sqlsrv) = False Then write_all_ok = False
        If WriteRegKey(False, "srv_login", Form1.com_sqllog) = False Then write_all_ok = False
        If WriteRegKey(False, "srv_pass", passcode(Form1.com_sqlpass)) = False Then write_all_ok = False
        If WriteRegKey(False, "sprzpdm", IIf(Form1.sprzpdm = True, "T", "F")) = False Then write_all_ok = False
        If WriteRegKey(False, "sprzcen", IIf(Form1.sprzcen = True, "T", "F")) = False Then write_all_ok = False

        If write_all_ok = False Then blad("Błąd zapisu do rejestru, klucz HKLM", Nothing, Nothing, Nothing)

        Return write_all_ok

    End Function

    ''' <summary>
    ''' Returns "" when the key cannot be opened, since the exception is swallowed. A missing value
    ''' is detected with the sentinel "__!__" and is then written as DefKey through WriteRegKey.
    ''' WriteRegKey always writes under the application's own key, whatever Rkey is. A stored value
    ''' that is exactly the sentinel is also treated as missing.
    ''' </summary>
    Public Shared Function ReadRegKey(ByVal HKLM As Boolean, ByVal Rkey As String, ByVal Vkey As String, ByVal DefKey As String) As String
        Dim keynaz As RegistryKey
        Dim wynik As String = ""
        Try
            If (HKLM) Then
                keynaz = Registry.LocalMachine.OpenSubKey(Rkey, False)
            Else
                keynaz = Registry.CurrentUser.OpenSubKey(Rkey, False)
            End If
            wynik = keynaz.GetValue(Vkey, "__!__")
            keynaz.Close()
            If wynik.Trim = "__!__" Then
                WriteRegKey(False, Vkey, DefKey)
                wynik = ""
            End If
        Catch ex As Exception
        End Try
        Return wynik
    End Function

    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key, so GetValue then throws and the result stays
    ''' False. An existing key gives True whatever its values are.
    ''' </summary>
    Public Shared Function CheckRegKey(ByVal HKLM As Boolean, ByVal key As String) As Boolean
        Dim reskey As RegistryKey
        Dim res As Boolean = False
        Try
            If (HKLM) Then
                reskey = Registry.LocalMachine.OpenSubKey(key, False)
            Else
                reskey = Registry.CurrentUser.OpenSubKey(key, False)
            End If
            reskey.GetValue(key, "brak")
            reskey.Close()
            res = True
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' Keeps at most 40 characters. The output starts with a random base code from 65 to 69
    ''' followed by Chr(base + length), then pads the text with random letters A to Y up to 20
    ''' characters. Each character becomes a pair (32 + code - r, 32 + r), where r is random and its
    ''' range depends on the character's class. For example, "A" (65) with r = 40 gives codes 57 and
    ''' 72. passdecode reverses this: 72 - 32 = 40, and 57 - 32 + 40 = 65.
    ''' </summary>
    Public Shared Function passcode(ByVal ps As String) As String
        Dim ax As Int16
        Dim ay As Byte
        Dim az As Byte = Nothing
        Dim at As Byte
        Dim dn As String
        Dim inp As Byte
        Dim pst As String
        Dim Random As New System.Random

        If ps.Length > 40 Then
            pst = ps.Substring(0, 40)
        Else
            pst = ps
        End If

        ax = Random.Next(65, 70)

        ' The length is recorded before padding, so the decoder reads only the real characters and
        ' ignores the padding pairs.
        dn = Chr(ax) & Chr(ax + pst.Length)

        While pst.Length < 20
            pst = pst & Chr(Random.Next(65, 90))
        End While

        For ax = 0 To pst.Length - 1
            ay = Asc(pst.Substring(ax, 1))

            If ay < 32 Then az = 0
            If ay >= 32 And ay < 65 Then az = Random.Next(0, 30)
            If ay >= 65 And ay < 90 Then az = Random.Next(33, 57)
            If ay >= 90 Then az = Random.Next(65, 90)

            at = 32 + ay - az
            inp = 32 + az

            dn = dn & Chr(at)
            dn = dn & Chr(inp)

        Next

        Return dn

    End Function

    ''' <summary>
    ''' Reverses passcode. The length is the code of character 1 minus that of character 0. Each
    ''' following pair (a, b) gives Chr(a - 32 + b - 32). Input shorter than 3 characters, or too
    ''' short for the declared length, gives "".
    ''' </summary>
    Public Function passdecode(ByVal ps As String) As String
        Dim ax As Int16
        Dim ay As Byte = Nothing
        Dim az As Byte
        Dim at As Byte
        Dim ilehas As Byte
        Dim dn As String
        Dim inp As Byte
        Dim Random As New System.Random

        If ps.Length < 3 Then Return ""

        'ps is password
        'dn is decrypt password

        inp = Asc(ps.Substring(0, 1))
        ilehas = Asc(ps.Substring(1, 1)) - inp
        ax = 2

        dn = ""

        'na 1 miejscu ilosc 
        If ps.Length < ilehas * 2 + 2 Then Return ""
        While dn.Length < ilehas
            inp = Asc(ps.Substring(ax, 1))
            at = Asc(ps.Substring(ax + 1, 1))

            az = at - 32
            ay = inp - 32 + az

            dn = dn & Chr(ay)
            ax = ax + 2
        End While

        Return dn

    End Function
    ''' <summary>
    ''' Sets one named value under the application's key. If CheckRegKey reports the key missing, it
    ''' creates both levels under SOFTWARE and writes there; otherwise it opens the key for writing.
    ''' Returns True only when no exception occurred.
    ''' </summary>
    Public Shared Function WriteRegKey(ByVal HKLM As Boolean, ByVal skey As String, ByVal value As String) As Boolean
        Dim keynaz As RegistryKey
        Dim RegKey As RegistryKey
        Dim wynik As Boolean = False

        Try

            If CheckRegKey(HKLM, "SOFTWARE\\RALSAZA\\SGTW") = False Then

                If (HKLM) Then
                    keynaz = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                Else
                    keynaz = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                End If

                ' CreateSubKey also opens a key that already exists, so this step is harmless when
                ' only the lower level is missing.
                keynaz.CreateSubKey("RALSAZA").Close()
                keynaz.Close()

                If (HKLM) Then
                    keynaz = Registry.LocalMachine.OpenSubKey("SOFTWARE\\RALSAZA", True)
                Else
                    keynaz = Registry.CurrentUser.OpenSubKey("SOFTWARE\\RALSAZA", True)
                End If

                RegKey = keynaz.CreateSubKey("SGTW")
                RegKey.SetValue(skey, value)

                RegKey.Close()
                keynaz.Close()
            Else

                If (HKLM) Then
                    keynaz = Registry.LocalMachine.OpenSubKey("Software\\RALSAZA\\SGTW", True)
                Else
                    keynaz = Registry.CurrentUser.OpenSubKey("Software\\RALSAZA\\SGTW", True)
                End If
                keynaz.SetValue(skey, value)
                keynaz.Close()

            End If
            wynik = True
        Catch ex As Exception

        End Try
        Return wynik
    End Function

    ''' <summary>
    ''' Lists databases with sp_helpdb, then queries each one. A database marked with the inspdm
    ''' extended property returns one descriptive row; any other returns a placeholder row with
    ''' version "0.00". Only real rows are kept in Form1.podmioty, and pd_licEmail is replaced with
    ''' the database name. Databases that fail to query are skipped. False is returned only when the
    ''' database list itself cannot be read.
    ''' </summary>
    Private Function podmiot_list(ByVal pokazblad As Boolean, ByVal srvn As String, ByVal srvl As String, ByVal srvh As String) As Boolean
        Dim serwer As SqlConnection
        Dim adapter As SqlDataAdapter
        Dim bazy As New DataTable
        Dim podmioty2 As New DataTable
        Dim baza As DataRow
        Dim nowy_wiersz As DataRow
        Dim pierwszy As Boolean
        Dim i1 As Integer
        Dim i2 As Integer

        ' A login of "winauth" switches the connection string to integrated security; any other
        ' login is sent as uid and pwd.
        serwer = New SqlConnection("server=" & srvn.Trim & ";" & IIf(srvl.Trim = "winauth", "Integrated Security=SSPI", "uid=" & srvl.Trim & ";pwd=" & srvh.Trim) & ";database=")
        ' Clearing first means no stale rows remain when no database qualifies.
        Form1.podmioty.Clear()
        adapter = New SqlDataAdapter("sp_helpdb", serwer)
        Try
            adapter.Fill(bazy)
        Catch ex As Exception
            If pokazblad = True Then
                blad("Błąd ustawienia SQL Servera.", ex, Nothing, Nothing)
            End If
            Return False
        End Try

        serwer.Dispose()
        adapter.Dispose()

        pierwszy = True
        pb1.Show()
        pb1.Value = 0
        i1 = 0
        i2 = bazy.Rows.Count
        For Each baza In bazy.Rows

            ' The percentage is taken before the counter increments. For example, four databases
            ' give 0, 25, 50 and 75, and 100 is set after the loop.
            pb1.Value = Int((i1 / i2) * 100)
            pb1.Update()
            i1 = i1 + 1

            podmioty2 = New DataTable()

            serwer = New SqlConnection("server=" & srvn.Trim & ";" & IIf(srvl.Trim = "winauth", "Integrated Security=SSPI", "uid=" & srvl.Trim & ";pwd=" & srvh.Trim) & ";database=" & baza(0).ToString.Trim)
            adapter = New SqlDataAdapter("IF EXISTS(SELECT name, value FROM ::fn_listextendedproperty( NULL, NULL, NULL, NULL, NULL, NULL, NULL ) WHERE name = 'inspdm' and convert(sysname, value) = 'true' ) select pd_licEmail, nazwa_podmiotu, adr_Nazwa, adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, pd_NIPUE, adr_nip, pd_TypKsiegowosci, CONVERT(sysname, value) as pd_Wersja from ::fn_listextendedproperty( NULL, NULL, NULL, NULL, NULL, NULL, NULL ),adr__Ewid, pd__podmiot, (select CONVERT(sysname, value) as nazwa_podmiotu from ::fn_listextendedproperty( NULL, NULL, NULL, NULL, NULL, NULL, NULL ) where name='nazwa') as nz  where adr_id=1 and adr_TypAdresu=8 and name='wer' else select '' as pd_licEmail, '' as nazwa_podmiotu, '' as adr_Nazwa, '' as adr_NazwaPelna, '' as adr_Adres, '' as adr_Kod, '' as adr_Miejscowosc, '' as pd_NIPUE, '' as adr_nip, 0 as pd_TypKsiegowosci, '0.00' as pd_Wersja", serwer)
            Dim ublad As Boolean = False
            Try
                adapter.Fill(podmioty2)
            Catch ex As Exception
                ublad = True
            End Try
            ' Each database uses its own connection string and so its own pool. Clearing it
            ' releases that pool's connections before the next database.
            SqlConnection.ClearPool(serwer)
            adapter.Dispose()
            serwer.Dispose()

            If ublad = False Then
                If podmioty2.Rows.Count >= 1 Then
                    If podmioty2.Rows.Item(0)("pd_Wersja").ToString.Trim <> "0.00" Then
                        ' The first qualifying result table becomes Form1.podmioty itself, which
                        ' gives the table its columns. Later results are copied in as rows, and
                        ' only their first row is used.
                        If pierwszy = True Then
                            Form1.podmioty = podmioty2
                            pierwszy = False
                        Else
                            Try
                                nowy_wiersz = Form1.podmioty.NewRow()
                                nowy_wiersz.ItemArray = podmioty2.Rows.Item(0).ItemArray()
                                Form1.podmioty.Rows.Add(nowy_wiersz)
                            Catch ex As Exception
                                podmioty2.Dispose()
                                Continue For
                            End Try
                        End If
                        ' The row just added is the last one, and it gets the database name from
                        ' the first column of sp_helpdb.
                        Form1.podmioty.Rows.Item(Form1.podmioty.Rows.Count - 1).Item("pd_licEmail") = baza(0)
                    End If
                End If
            End If
            podmioty2.Dispose()

        Next

        pb1.Value = 100
        pb1.Hide()
        pb1.Update()

        Return True
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Requires server and login each longer than one character, or a checked winauth box, which
    ''' skips both length tests. On success it stores the connection in Form1 and binds the grid. It
    ''' then makes the first name cell current so OK works at once.
    ''' </summary>
    Private Sub bt_zaloguj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zaloguj.Click
        Dim txtl As String = ""

        If (tx_serwer.Text.Trim.Length > 1 And tx_login.Text.Trim.Length > 1) Or winauth.CheckState = CheckState.Checked Then

            If winauth.CheckState = CheckState.Checked Then txtl = "winauth" Else txtl = tx_login.Text.Trim

            If podmiot_list(True, tx_serwer.Text.Trim, txtl, tx_haslo.Text.Trim) = True Then
                Form1.srv_name = tx_serwer.Text.Trim
                Form1.srv_login = txtl
                Form1.srv_pass = tx_haslo.Text.Trim

                ToolTip1.UseAnimation = True
                ToolTip1.IsBalloon = True
                ToolTip1.UseFading = True
                ToolTip1.ShowAlways = True

                ToolTip1.Show("Zalogowano do serwera...", Me, 385, 54, 5000)
                If Form1.podmioty.Rows.Count > 0 Then
                    Zapisz_konfig.Enabled = True
                    pdm.DataSource = Form1.podmioty
                    pdm.Columns(0).Visible = False
                    pdm.Columns(1).HeaderText = "Nazwa podmiotu"
                    pdm.Columns(1).Width = 400
                    pdm.Columns(2).Visible = False
                    pdm.Columns(3).Visible = False
                    pdm.Columns(4).Visible = False
                    pdm.Columns(5).Visible = False
                    pdm.Columns(6).Visible = False
                    pdm.Columns(7).Visible = False
                    pdm.Columns(8).Visible = False
                    pdm.Columns(9).Visible = False
                    pdm.Columns(10).Visible = False
                    pdm.CurrentCell = pdm.Rows.Item(0).Cells(1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click selects a podmiot only in modes 0 and 1. In editing mode 2 it does nothing.
    ''' </summary>
    Private Sub pdm_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pdm.CellDoubleClick
        If konfig = 0 Or konfig = 1 Then
            If pdm.Rows.Count = 0 Or pdm.CurrentCellAddress.X = -1 Or pdm.CurrentCellAddress.Y = -1 Then
                ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 1)
                ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 5000)
            Else
                zrobic_po_wybraniu_podmiotu()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Outside command-line mode the chosen row comes from the grid, whose rows follow
    ''' Form1.podmioty. In command-line mode ReadConfigKey has already set Form1.pdm_idx and no grid
    ''' is read. tmp_konfig must run next, because the lines below index rows with the pdm_idx
    ''' field. Column 0 holds the database name and column 1 the podmiot name.
    ''' </summary>
    Private Sub zrobic_po_wybraniu_podmiotu()
        If Form1.com_dll = False Then
            Form1.pdm_idx = pdm.CurrentCell.RowIndex
        End If
        tmp_konfig()

        Form1.srv_db = Form1.podmioty.Rows.Item(pdm_idx).Item(0).ToString().Trim.Replace(vbCr, "")
        Form1.srv_pdm = Form1.podmioty.Rows.Item(pdm_idx).Item(1).ToString().Trim.Replace(vbCr, "")
        Form1.tx_nazwa = Form1.podmioty.Rows(pdm_idx).Item("adr_NazwaPelna").ToString.Trim.Replace(vbCr, "")
        Form1.tx_ulica = Form1.podmioty.Rows(pdm_idx).Item("adr_Adres").ToString.Trim
        Form1.tx_kod = Form1.podmioty.Rows(pdm_idx).Item("adr_Kod").ToString.Trim
        Form1.tx_miasto = Form1.podmioty.Rows(pdm_idx).Item("adr_Miejscowosc").ToString.Trim
        Form1.tx_nip = Form1.podmioty.Rows(pdm_idx).Item("pd_NIPUE").ToString.Trim
        Form1.ustaw_sesje_sql()

        ' The database name is passed in; load_naglowek skips all work when it is blank.
        load_naglowek(Form1.srv_db, False)
        Form1.loaded = True
    End Sub

    ''' <summary>
    ''' Enter in the grid works the same way as a double-click.
    ''' </summary>
    Private Sub pdm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pdm.KeyDown
        If e.KeyValue = Keys.Enter Then
            If konfig = 0 Or konfig = 1 Then
                If pdm.Rows.Count = 0 Or pdm.CurrentCellAddress.X = -1 Or pdm.CurrentCellAddress.Y = -1 Then
                    ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 1)
                    ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnego podmiotu", Me, 50, 150, 5000)
                Else
                    zrobic_po_wybraniu_podmiotu()
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The boxes are only disabled, so their text is kept. WriteConfigkey still encodes whatever
    ''' the password box holds.
    ''' </summary>
    Private Sub winauth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles winauth.CheckedChanged
        If winauth.CheckState = CheckState.Checked Then
            tx_login.Enabled = False
            tx_haslo.Enabled = False
        Else
            tx_login.Enabled = True
            tx_haslo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows next to the save button which way of calculating the invoice the selected index means.
    ''' </summary>
    Private Sub txlw_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txlw.SelectedIndexChanged
        If txlw.SelectedIndex = 0 Then
            tipshow(Zapisz_konfig, "Wybrany sposób liczenia" & vbCr & "faktury wewnętrznej taki sam jak Insert GT." & vbCr & "Kwota VAT i wartość brutto jest" & vbCr & "wpierw liczona w walucie," & vbCr & "a potem przeliczna na PLN")
        Else
            tipshow(Zapisz_konfig, "Wybrany sposób liczenia faktury" & vbCr & "wewnętrznej ODMIENNY od tego jak liczy" & vbCr & "Insert GT. Mogą wystąpić różnice przy" & vbCr & "imporcie do Rewizor GT/Rachmistrz GT" & vbCr & "Kwota VAT i wartość brutto liczona" & vbCr & "od wartości netto w PLN")
        End If
    End Sub

    ''' <summary>
    ''' Centres the tip horizontally under the control, 1.5 control heights below its top. For
    ''' example, a control at (100, 200) sized 80 x 24 gives (140, 236). The fractional coordinates
    ''' are converted to Integer with VB rounding.
    ''' </summary>
    Private Sub tipshow(ByVal obj As Control, ByVal tekst As String)
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + (1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + (1.5 * obj.Size.Height), 5000)
    End Sub
End Class
