''' <summary>
''' A dialog that takes a currency, rate, date, bank and rate type, with OK and Cancel setting its
''' DialogResult. When kurspyt is True, changing the bank, the rate type or the date calls
''' zaladujkurs. zaladujkurs reads the matching rate from sl_WalutaKurs joined with
''' sl_WalutaTabelaKursow into txtkurs and the table symbol into ctabela. When no usable rate is
''' found it shows lt9 instead, and any key press or mouse click on the form or its inputs hides lt9
''' again. The public znajdz_tabela does the reverse lookup, finding a table symbol from a rate
''' value.
''' </summary>
Public Class Fvwnumer
    ''' <summary>
    ''' While False, the bank, rate-type and date handlers never query the database, so the fields
    ''' keep whatever the caller or user typed.
    ''' </summary>
    Public kurspyt As Boolean = False
    ''' <summary>
    ''' dod holds the last date a rate was loaded for, so the date handlers reload only on a real
    ''' change; dod2 must be set before the form loads, since Load copies its date into cdata.
    ''' </summary>
    Public dod, dod2 As Date

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtkurs_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtkurs.Leave
        Dim ck As String
        Dim cc As Double = 0
        ' Val reads only a dot as the decimal mark, so commas are swapped first; for example
        ' "4,2563" is read as 4.2563 and rewritten with four decimals using the current culture's
        ' format.
        ck = txtkurs.Text.Trim
        Try
            cc = Val(ck.Replace(",", "."))
            ck = cc.ToString("# ##0.0000")
        Catch ex As Exception
        End Try
        txtkurs.Text = ck
    End Sub
    Private Sub ckur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckur.SelectedIndexChanged
        If kurspyt Then
            zaladujkurs()
        End If
    End Sub

    Private Sub cdata_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdata.CloseUp
        ' CloseUp and Leave can both fire for one edit; comparing with dod stops the second from
        ' repeating the query.
        If kurspyt And dod <> cdata.Value.Date Then
            dod = cdata.Value.Date
            zaladujkurs()
        End If
    End Sub

    Private Sub cdata_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdata.Leave
        If kurspyt And dod <> cdata.Value.Date Then
            dod = cdata.Value.Date
            zaladujkurs()
        End If
    End Sub
    Private Sub cbank_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbank.SelectedIndexChanged
        If kurspyt Then
            zaladujkurs()
        End If
    End Sub

    Public Function znajdz_tabela(ByVal dt As Date, ByVal waluta As String, ByVal kurs As String, ByVal bankid As Integer) As String
        Dim tsymbol As String = ""
        Dim ds1 As New DataTable
        Dim zapytanie As String
        Dim da1 As SqlClient.SqlDataAdapter
        ' The date is written as month/day/year without zero padding. The rate is matched against
        ' the average, purchase and sale columns, so a table is found whichever rate type produced
        ' the value.
        zapytanie = "SELECT * from sl_WalutaKurs, sl_WalutaTabelaKursow WHERE wk_IdTabeli=wtk_ID and wk_Data='" & dt.Month.ToString & "/" & dt.Day.ToString & "/" & dt.Year.ToString & "' AND wk_Symbol=@waluta AND wtk_IdBanku=" & bankid.ToString.Trim & " AND (wk_sredni=@kurs OR wk_zakup=@kurs OR wk_sprzedaz=@kurs)"
        da1 = New SqlClient.SqlDataAdapter(zapytanie, Form1.myConnection)
        da1.SelectCommand.Parameters.AddWithValue("@waluta", If(waluta, ""))
        ' Commas become dots so the rate text matches a value written like "4.2563".
        da1.SelectCommand.Parameters.AddWithValue("@kurs", kurs.Replace(",", "."))
        Try
            da1.Fill(ds1)
        Catch ex As Exception
            MsgBox("Błąd ustawienia odczytu danych kursów walut i tabel. Opis błędu: " & ex.Message)
            da1.Dispose()
            ' A query failure returns an empty string, the same result as when no table matches.
            Return ""
        End Try
        da1.Dispose()
        If ds1.Rows.Count > 0 Then
            ' Only the first returned row is used when several tables match.
            tsymbol = ds1.Rows(0).Item("wtk_symbol")
        End If
        Return tsymbol
    End Function

    Private Sub zaladujkurs()
        Dim bankid As Integer
        Dim ds1 As New DataTable
        Dim kursc As Double

        ' The bank id comes from the Form1.bank row at cbank's selected index, so the combo items
        ' and that table's rows are read in the same order.
        bankid = Form1.bank.Rows(cbank.SelectedIndex).Item("wbn_id")
        Dim zapytanie As String = "SELECT * from sl_WalutaKurs, sl_WalutaTabelaKursow WHERE wk_Data='" & cdata.Value.Month.ToString & "/" & cdata.Value.Day.ToString & "/" & cdata.Value.Year.ToString & "' AND wk_Symbol=@waluta AND wk_IdTabeli=wtk_id AND wtk_IdBanku=" & bankid.ToString.Trim
        Dim da1 As New SqlClient.SqlDataAdapter(zapytanie, Form1.myConnection)
        da1.SelectCommand.Parameters.AddWithValue("@waluta", Combo_waluta.Text.Trim)
        Try
            da1.Fill(ds1)
        Catch ex As Exception
            MsgBox("Błąd ustawienia odczytu danych kursów walut. Opis błędu: " & ex.Message)
            da1.Dispose()
            Exit Sub
        End Try
        da1.Dispose()
        ' With no row for that date, currency and bank, lt9 is shown and ctabela is cleared, while
        ' txtkurs keeps its current text.
        If ds1.Rows.Count = 0 Then
            lt9.Visible = True
            ctabela.Text = ""
            Exit Sub
        ElseIf ds1.Rows.Count > 0 And ds1.Rows(0).Item("wk_Sprzedaz") = 0 And ds1.Rows(0).Item("wk_Sredni") = 0 And ds1.Rows(0).Item("wk_Zakup") = 0 Then
            lt9.Visible = True
            ctabela.Text = ""
            Exit Sub
        End If
        ' Cases 0, 1 and 2 follow the ckur item order: sprzedaży, średni, zakupu. With no rate
        ' type selected, kursc stays 0 and the warning is shown.
        Select Case ckur.SelectedIndex
            Case 0
                kursc = ds1.Rows(0).Item("wk_Sprzedaz")
            Case 1
                kursc = ds1.Rows(0).Item("wk_Sredni")
            Case 2
                kursc = ds1.Rows(0).Item("wk_zakup")
        End Select
        If kursc = 0 Then
            lt9.Visible = True
            ctabela.Text = ""
            Exit Sub
        End If
        lt9.Visible = False
        ' Four decimals with dots in any culture, so 4.25 becomes "4.2500"; this matches the form
        ' znajdz_tabela compares against.
        txtkurs.Text = kursc.ToString("#####0.0000").Replace(",", ".")
        ctabela.Text = ds1.Rows(0).Item("wtk_symbol")
    End Sub

    Private Sub Fvwnumer_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' This and the key and mouse handlers below only hide lt9, so the warning stays visible
        ' until the user next interacts.
        lt9.Visible = False
    End Sub

    Private Sub txtnr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnr.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub Combo_waluta_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo_waluta.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub txtkurs_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtkurs.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub cdata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cdata.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub ckur_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ckur.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub cbank_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbank.KeyPress
        lt9.Visible = False
    End Sub

    Private Sub Fvwnumer_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub txtnr_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtnr.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub Combo_waluta_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Combo_waluta.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub txtkurs_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtkurs.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub cdata_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cdata.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub ckur_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckur.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub cbank_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cbank.MouseClick
        lt9.Visible = False
    End Sub

    Private Sub Fvwnumer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only dod2 is applied here; dod is not touched, so the first date check compares against
        ' whatever value dod already holds.
        cdata.Value = dod2.Date
    End Sub
End Class
