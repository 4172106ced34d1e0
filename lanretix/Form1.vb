' Checks a program licence, loads warehouses and active users into shared DataTables, and lists
' documents from a SQL Server database in a grid, filtered by a date range and the chosen
' warehouse. load_magazyny has to run before load_faktury, because the warehouse filter reads the
' magazyny row at the combo's selected index. That only works while the combo items and the table
' rows stay in the same order. Both methods query through myConnection, and the close button
' disposes that connection and ends the process.
Imports System.Data.SqlClient
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Shared sprzpdm As Boolean = False
    Public Shared sprzcen As Boolean = False
    Public Shared Reg_Proj_Wersja As String = "1.63 11.11.2012"
    ''' <summary>
    ''' When this is True, load_magazyny preselects the warehouse whose mag_id equals com_magid
    ''' instead of the main warehouse.
    ''' </summary>
    Public Shared com_dll As Boolean = False
    Public Shared com_sqldb As String = ""
    Public Shared com_sqlsrv As String = ""
    Public Shared com_sqllog As String = ""
    Public Shared com_sqlpass As String = ""
    Public Shared com_magid As Integer = -1
    Public Shared com_first As Boolean = False

    Private Declare Function BlockInput Lib "user32" (ByVal fBlock As Long) As Long
    Public srv_login, srv_pass, srv_name, srv_db, srv_pdm As String
    Public gt_login, gt_pass As String
    Public nrf As Kurs
    Public pdm_idx As Integer
    Public gt_usrid As Integer
    Public loaded As Boolean = False
    Public tx_naglowek_txt, tx_miasto, tx_nazwa, tx_ulica, tx_kod, tx_nip As String
    Public printDialog1 As Object = New PrintDialog
    Public myConnection As SqlConnection
    ''' <summary>
    ''' As New with several names gives each variable its own DataTable, and being Shared they are
    ''' one set for every Form1 instance.
    ''' </summary>
    Public Shared pracownicy, faktury, magazyny, podmioty, danepdm, pozycje, vat, dokument, dtwarwal, adres, waluta, bank, kurswal As New DataTable
    Public loginok As Boolean = False
    Public reg_proj As String = "Faktura wewnętrzna dla Subiekta GT"
    Public Shared oknip As String = "111-111-11-11"
    Public Shared Data_Waznosci_Hasla As Date
    Public Shared Liczba_Stanowisk As Integer
    Public Shared Haslo_Serwis As String
    Public Shared Master_Haslo_Serwis As String
    Public Shared DemoData As Date
    Public demo As Boolean = False
    Public licnazwa As String = "Wersja DEMO"
    Public Licencja_Numer As Integer = 0
    Public WersjaUprawenien As Integer = 160
    Public SerwisInsert As Boolean = False
    Public Login_Serwis As String = ""
    Public ProgramNumer As Byte = 3
    Public strona, linia, count, lpp As Short
    Public countstr As Integer
    Private IDziesiatka As Short
    Private Przerwa As Boolean
    Friend WithEvents PreviewFile As New System.Windows.Forms.MenuItem
    Friend WithEvents printPreviewDialog1 As New System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ThePrintDocument As New System.Drawing.Printing.PrintDocument

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The licence check: lic, or when it is empty the value "licencja" under the program's
    ''' registry key, decoded by passdecodelic into "NIPs;name;number;expiry date (yyyy-MM-dd)". Only
    ''' a licence that decodes and has not run out sets oknip, licnazwa, Licencja_Numer and
    ''' Data_Waznosci_Hasla; otherwise the defaults stay and the program runs as WERSJA DEMO.
    ''' pokaz shows the reason of a refusal.
    ''' </summary>
    Public Sub ReadLicense(ByVal lic As String, ByVal pokaz As Boolean)
        Dim pola() As String
        Dim powod As String
        Dim waznosc As Date
        ' The registry value is used only when no licence text is passed in.
        If String.IsNullOrEmpty(lic) Then lic = konfiguracja.ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "licencja", "").Trim
        Try
            pola = konfiguracja.passdecodelic(lic).Split(";"c)
            If pola.Length <> 4 Then
                powod = "Brak licencji programu."
            Else
                ' ParseExact with the invariant culture makes the expiry check independent of the
                ' machine's regional settings, and a malformed date throws into the Catch below.
                waznosc = Date.ParseExact(pola(3).Trim, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                ' An expiry date equal to today still counts as valid; only earlier dates are
                ' refused.
                If waznosc < Date.Today Then
                    powod = "Licencja programu wygasła " & pola(3).Trim
                Else
                    ' CInt runs before any field is assigned, so a non-numeric licence number
                    ' throws and leaves all defaults unchanged.
                    Licencja_Numer = CInt(pola(2))
                    oknip = pola(0).Trim
                    licnazwa = pola(1).Trim
                    Data_Waznosci_Hasla = waznosc
                    ' Leaving here skips the refusal message, since powod is only set on the
                    ' failing paths.
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' This catches every failure in decoding, splitting, date parsing or number conversion
            ' alike.
            powod = "Nieprawidłowa licencja programu."
        End Try
        If pokaz Then blad(powod, Nothing, Nothing, Nothing)
    End Sub

    Public Function load_magazyny(ByVal pdm As String) As Boolean
        ' A blank pdm loads nothing and also leaves pracownicy as it was.
        If pdm.Trim.Length = 0 Then
            Return False
        End If
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, magazyny, "SELECT mag_id, mag_nazwa, mag_symbol, mag_Glowny FROM dbo.sl_magazyn", "Bład odczytu danych magazynów", Nothing, 1500, Nothing) Then
            Return False
        End If
        mgx_combo.Items.Clear()
        Dim i As Integer = 0
        Dim wybrany As Integer = -1
        Dim wiersz As DataRow
        ' Combo items are added in the same order as the magazyny rows, which load_faktury relies
        ' on to map SelectedIndex back to a mag_id.
        For i = 0 To magazyny.Rows.Count - 1
            wiersz = magazyny.Rows(i)
            mgx_combo.Items.Add(wiersz("mag_symbol").ToString & " - " & wiersz("mag_nazwa").ToString)
            If com_dll Then
                If wiersz("mag_id") = com_magid Then
                    wybrany = i
                End If
            ElseIf CBool(wiersz("mag_glowny")) Then
                ' If several rows match, the loop keeps the last one.
                wybrany = i
            End If
        Next
        If wybrany >= 0 Then
            mgx_combo.SelectedIndex = wybrany
        Else
            ' This falls back to the first warehouse, which relies on the table having at least
            ' one row.
            mgx_combo.SelectedIndex = 0
        End If
        ' The method's result is whether the active-user query succeeded, ordered by surname
        ' followed by first name.
        Return Wspolne_RALSAZA.sql_Select(myConnection, True, pracownicy, "SELECT uz_id, uz_Imie, uz_Nazwisko, uz_Haslo FROM pd_uzytkownik WHERE uz_status=1 ORDER BY uz_nazwisko+' '+uz_imie", "Błąd odczytu danych pracowników", Nothing, 1500, Nothing)
    End Function

    Private Function load_faktury(ByVal pdm As String) As Boolean
        If pdm.Trim.Length = 0 Then
            Return False
        End If
        Dim sql As String = "select dok_id, dok_datawyst, dok_nrpelny, dok_nrpelnyoryg, adr_nazwa, dok_wartnetto, dok_wartbrutto from dok__dokument, adr__ewid where adr_idobiektu=dok_platnikID and adr_typadresu=1 and (dok_typ=1 or dok_typ=5) and (dok_rodzajoperacjiVAT=2 or dok_rodzajoperacjiVAT=3 or dok_rodzajoperacjiVAT=4) and dok_datawyst>="
        ' Dates are written as month/day/year without padding, so 7 March 2012 to 31 March 2012
        ' gives '3/7/2012' and '3/31/2012'.
        sql = sql & "'" & dt1.Value.Month.ToString & "/" & dt1.Value.Day.ToString & "/" & dt1.Value.Year.ToString & "' AND dok_datawyst<='" & dt2.Value.Month.ToString & "/" & dt2.Value.Day.ToString & "/" & dt2.Value.Year.ToString & "'"
        If Not String.IsNullOrEmpty(mgx_combo.ToString) And mgx_combo.SelectedIndex >= 0 Then
            ' Column 0 of magazyny is mag_id, taken from the row at the combo's index.
            sql = sql & " and dok_magid=" & magazyny.Rows(mgx_combo.SelectedIndex)(0).ToString.Trim
        End If
        sql &= " order by dok_datawyst desc"
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, faktury, sql, "Błąd ustawienia odczytu danych faktur.", Nothing, 1500, Nothing) Then
            Return False
        End If
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, waluta, "SELECT wl_symbol FROM sl_waluta WHERE wl_aktywna=1", "Błąd ustawienia odczytu danych walut.", Nothing, 1500, Nothing) Then
            Return False
        End If
        ' The column indexes below follow the column order of the SELECT in the sql string.
        dane.DataSource = faktury
        dane.Columns(0).Visible = False
        dane.Columns(1).Width = 70
        dane.Columns(1).HeaderText = "Data"
        dane.Columns(2).HeaderText = "Numer"
        dane.Columns(3).Width = 200
        dane.Columns(3).HeaderText = "Numer oryginału"
        dane.Columns(4).HeaderText = "Kontrahent"
        dane.Columns(5).Width = 110
        dane.Columns(5).HeaderText = "Wartość Netto"
        dane.Columns(5).DefaultCellStyle.Format = "###,###,###,###.00"
        dane.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dane.Columns(6).Width = 110
        dane.Columns(6).HeaderText = "Wartość Brutto"
        dane.Columns(6).DefaultCellStyle.Format = "###,###,###,###.00"
        dane.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' With more than 16 rows, the number and contractor columns are 10 and 8 pixels narrower
        ' than otherwise.
        If faktury.Rows.Count > 16 Then
            dane.Columns(2).Width = 120
            dane.Columns(4).Width = 282
        Else
            dane.Columns(2).Width = 130
            dane.Columns(4).Width = 290
        End If
        If faktury.Rows.Count > 0 Then
            ' The current cell is put on the date column because column 0 is hidden, and a
            ' DataGridView cannot make a hidden cell current.
            dane.CurrentCell = dane.Rows(0).Cells("dok_datawyst")
        End If
        Return True
    End Function

    Private Sub bt_end_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_end.Click
        ' End stops the process at once without raising form-closing events, so the connection is
        ' disposed explicitly first.
        myConnection.Dispose()
        End
    End Sub
End Class
