' Opens a SQL Server session and runs a dialog where the user confirms or changes the internal
' invoice number, exchange rate, bank, rate table and date of the document in row 0 of dokument,
' then saves them into that document's notes. ustaw_sesje_sql creates and opens the shared
' myConnection, which fn_nrfw then uses for every query. fn_nrfw fills the Fvwnumer dialog from
' the document row, the bank table and values saved earlier in the notes, which podziel_opis reads
' from a " | " separated "key: value" text. On saving, fn_nrfw writes that same text again.
' Results come back in a Kurs whose blad flag marks a cancel or a failed read.
Imports System.Data.SqlClient
Imports Microsoft.Office
Imports System.Data.Odbc
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The login "winauth" selects integrated security, and any other login sends uid and pwd.
    ''' Connection Timeout=0 makes the open wait without limit. On success the connection stays open
    ''' for later commands. On any failure the message is shown, the connection is disposed and End
    ''' stops the whole application.
    ''' </summary>
    Public Sub ustaw_sesje_sql()
        myConnection = New SqlConnection("server=" + srv_name.Trim + ";" + IIf(srv_login.Trim = "winauth", "Integrated Security=SSPI", "uid=" + srv_login.Trim + ";pwd=" + srv_pass.Trim) + ";Connection Timeout=0;database=" + srv_db) 'łączenie z bazą
        Try

            Dim myCommand As New SqlCommand
            myCommand.Connection = myConnection
            ' SET LANGUAGE holds only for this connection's session, so it must run on the same
            ' connection the later commands use.
            myCommand.CommandText = "SET LANGUAGE ENGLISH"
            myCommand.CommandTimeout = 15
            myCommand.CommandType = CommandType.Text
            myConnection.Open() 'otwarcie bazy danych 
            myCommand.ExecuteNonQuery()
            myCommand.Dispose()

        Catch ex As Exception
            MsgBox("Błąd aktualizacju języka sesji. Opis błędu: " + ex.Message)
            myConnection.Dispose()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Returns blad True when the bank table cannot be read or the dialog is cancelled. On the
    ''' early exit no other field is set.
    ''' </summary>
    Private Function fn_nrfw() As Kurs
        Dim opis As String
        Dim dane_dok As New Kurs
        Dim nrdp As KursOpis
        Dim dod As Date
        Dim id_dok As Integer
        Dim ws As Integer = 0
        Dim id_banku As Integer = -1

        Dim adapter_bank As New SqlDataAdapter("SELECT * from sl_WalutaBank", myConnection)
        Dim dr As DataRow

        ' Cleared first so that repeated calls do not pile up duplicate bank rows.
        bank.Clear()
        Try
            adapter_bank.Fill(bank)
        Catch ex As Exception
            MsgBox("Błąd ustawienia odczytu danych banków. Opis błędu: " + ex.Message)
            fn_nrfw.blad = True
            Exit Function
        End Try
        adapter_bank.Dispose()


        dane_dok.wt_kurs_org = dokument.Rows(0)("dok_walutakurs")

        dane_dok.wt_waluta_org = dokument.Rows(0)("dok_waluta")

        opis = dokument.Rows(0)("dok_Uwagi").ToString.Trim
        Dim org_opis As String = opis

        'domyślne parametry kursu w dokumencie
        Dim nrfwn As New Fvwnumer
        nrfwn.cbank.Items.Clear()
        For Each dr In bank.Rows
            nrfwn.cbank.Items.Add(dr("wbn_Nazwa"))
            ' The flagged bank becomes the default choice. If several rows are flagged, the last
            ' one read wins.
            If dr("wbn_Podstawowy") Then

                nrfwn.cbank.Text = dr("wbn_Nazwa")
            End If
        Next
        nrfwn.ckur.SelectedIndex = 1


        nrfwn.Combo_waluta.Items.Clear()
        For Each dr In waluta.Rows

            nrfwn.Combo_waluta.Items.Add(dr(0))
        Next

        ' The currency can be edited only when the document carries PLN at rate 1.0. Otherwise the
        ' stored currency stays fixed and the warning is hidden.
        If dane_dok.wt_waluta_org = "PLN" And dane_dok.wt_kurs_org = 1.0 Then
            nrfwn.uwaga.Visible = True
            nrfwn.Combo_waluta.Enabled = True
        Else
            nrfwn.uwaga.Visible = False
            nrfwn.Combo_waluta.Enabled = False
        End If
        nrfwn.Combo_waluta.Text = dane_dok.wt_waluta_org
        nrfwn.txtkurs.Text = dane_dok.wt_kurs_org.ToString("#####0.0000")
        dod = dokument.Rows(0)("dok_datawyst")
        id_dok = dokument.Rows(0)("dok_id")


        ' Values saved earlier in the notes override the defaults set above. Missing keys come
        ' back as empty strings, and the date falls back to the issue date.
        nrdp = podziel_opis(opis, dod)
        nrfwn.dod = dod
        nrfwn.dod2 = nrdp.dt


        If Not String.IsNullOrEmpty(nrdp.kurs) Then nrfwn.txtkurs.Text = nrdp.kurs

        If Not String.IsNullOrEmpty(nrdp.bank) Then
            nrfwn.cbank.Text = nrdp.bank
        Else

            For Each dr In bank.Rows
                ' Both values are checked for DBNull before comparing, because comparing DBNull
                ' with "=" throws. A match selects the bank stored on the document.
                If dokument.Rows(0)("dok_WalutaIdBanku").GetType().ToString() <> "System.DBNull" And dr("wbn_ID").GetType().ToString() <> "System.DBNull" Then If dr("wbn_ID") = dokument.Rows(0)("dok_WalutaIdBanku") Then nrfwn.cbank.Text = dr("wbn_Nazwa")
            Next
        End If
        If Not String.IsNullOrEmpty(nrdp.tbl) Then
            nrfwn.ctabela.Text = nrdp.tbl
        Else

            For Each dr In bank.Rows
                ' The bank name is resolved back to its ID. If no name matches, id_banku stays -1
                ' and the table lookup is skipped.
                If dr("wbn_Nazwa") = nrfwn.cbank.Text.Trim Then id_banku = dr("wbn_ID")

            Next

            If id_banku >= 0 Then nrfwn.ctabela.Text = Fvwnumer.znajdz_tabela(nrfwn.dod2, nrfwn.Combo_waluta.Text, nrfwn.txtkurs.Text, id_banku)
        End If
        If Not String.IsNullOrEmpty(nrdp.numer) Then
            nrfwn.txtnr.Text = nrdp.numer
        Else
            ' Leading non-digits are dropped from the full number, e.g. "FV 12/05" becomes
            ' "12/05". Once the first digit is found, ws is set past the end, which stops the
            ' loop. A number with no digit is kept unchanged.
            Dim n As String = dokument.Rows(0)("dok_NrPelny").ToString.Trim
            ws = 0
            While ws < n.Length
                If Char.IsDigit(n.Chars(ws)) Then
                    n = n.Substring(ws)
                    ws = n.Length
                End If
                ws += 1
            End While
            nrfwn.txtnr.Text = n
        End If

        nrfwn.kurspyt = True
        nrfwn.ShowDialog(Me)

        If nrfwn.DialogResult = Windows.Forms.DialogResult.Cancel Then
            fn_nrfw.blad = True
        Else

            fn_nrfw.nrf = nrfwn.txtnr.Text.Trim

            Try
                ' Val only reads a dot as the decimal point, so "4,1234" is turned into "4.1234"
                ' first. Val gives 0 for non-numeric text.
                fn_nrfw.wt_kurs = Val(nrfwn.txtkurs.Text.Trim.Replace(",", "."))
            Catch ex As Exception
                fn_nrfw.wt_kurs = dane_dok.wt_kurs_org
            End Try

            fn_nrfw.wt_kurs_org = dane_dok.wt_kurs_org

            fn_nrfw.wt_waluta = nrfwn.Combo_waluta.Text
            fn_nrfw.wt_waluta_org = dane_dok.wt_waluta_org

            ' ToString follows the current culture and may give "4,1234". The comma is swapped for
            ' a dot so the stored rate always uses a dot.
            fn_nrfw.wt_kursstr = fn_nrfw.wt_kurs.ToString("#####0.0000").Replace(",", ".")
            fn_nrfw.tbl = nrfwn.ctabela.Text.Trim
            fn_nrfw.bank = nrfwn.cbank.Text.Trim

            ' Written as yyyy-MM-dd so that DateTime.Parse in podziel_opis can read it back.
            fn_nrfw.data = nrfwn.cdata.Value.Year.ToString + "-" + nrfwn.cdata.Value.Month.ToString("00") + "-" + nrfwn.cdata.Value.Day.ToString("00")
            fn_nrfw.blad = False

            Try

                Dim myCommand As New SqlCommand
                Dim uwagi As String
                ' These keys and the " | " separators must match what podziel_opis reads back. The
                ' previous notes are appended only when a table name is set, and only when they
                ' are not notes saved here before: of those only the extra description is kept.
                uwagi = "Faktura wewnętrzna: " + fn_nrfw.nrf + _
                        " | Kurs: " + fn_nrfw.wt_kursstr + _
                        " | Data: " + fn_nrfw.data + " | " + _
                        IIf(fn_nrfw.bank.Length > 0, "Bank: " + fn_nrfw.bank + " | ", "") + _
                        IIf(fn_nrfw.tbl.Length > 0, "Tabela: " + fn_nrfw.tbl + " | " + IIf(org_opis.StartsWith("Faktura wewnętrzna: "), "", org_opis.Replace("'", "")), "") + _
                        IIf(nrdp.opis.Length > 0, nrdp.opis.Replace("'", """"), "")


                myCommand.Connection = myConnection
                ' Parameters keep quotes in the notes from breaking the SQL. A failed update is
                ' only reported, and blad stays False.
                myCommand.CommandText = "UPDATE dok__dokument SET dok_Uwagi=@uwagi where dok_id=@id"
                myCommand.CommandTimeout = 15
                myCommand.CommandType = CommandType.Text
                myCommand.Parameters.AddWithValue("@uwagi", uwagi)
                myCommand.Parameters.AddWithValue("@id", id_dok)


                myCommand.ExecuteNonQuery()
                myCommand.Dispose()

            Catch ex As Exception
                MsgBox("Błąd aktualizacju numeru i waluty. Opis błędu: " + ex.Message, vbExclamation, reg_proj)
            End Try
        End If
        ' Disposed only after every value has been read from the dialog's controls.
        nrfwn.Dispose()
    End Function

    Private Function podziel_opis(ByVal opis As String, ByVal dt As Date) As KursOpis ' rozpisuje tekst uwag na numer, kurs, tabela itp. Dodatkowy opis po | jest dyskretny.
        Dim klucz As String
        Dim pozycje() As String
        Dim para() As String
        Dim wsk As Byte
        Dim jest As Boolean = False
        Dim wartosc As String ' jezeli nie zaczyna się od "Faktura wewnętrzna" to nie ma sensu przeszukiwać, czyli brak danych do odczytu
        podziel_opis.kurs = ""
        wsk = 0
        podziel_opis.bank = ""
        podziel_opis.dt = dt
        podziel_opis.numer = ""
        podziel_opis.opis = ""
        podziel_opis.tbl = ""
        klucz = ""
        wartosc = ""
        ' Only notes longer than the 20-character prefix "Faktura wewnętrzna: " are parsed. Any
        ' other notes give empty fields and the passed date.
        If opis.Trim.Length > 20 AndAlso opis.Trim.Substring(0, 20) = "Faktura wewnętrzna: " Then

            pozycje = opis.Split("|")
            While wsk < pozycje.Length
                ' Only the text between the first and second colon is kept as the value, so a
                ' value that contains a colon is cut short.
                para = pozycje(wsk).Trim.Split(":")
                jest = True
                If para.Length > 1 Then
                    klucz = para(0).Trim.ToUpper
                    wartosc = para(1).Trim
                    Select Case klucz
                        Case "FAKTURA WEWNĘTRZNA"
                            podziel_opis.numer = wartosc
                            jest = False
                        Case "KURS"
                            jest = False
                            Try
                                ' The rate is kept only when it reads as greater than zero, and it
                                ' is stored with a dot as the decimal point.
                                If Val(wartosc.Replace(",", ".")) > 0 Then podziel_opis.kurs = wartosc.Replace(",", ".")
                            Catch ex As Exception

                            End Try

                        Case "DATA"
                            jest = False
                            Try
                                podziel_opis.dt = DateTime.Parse(wartosc)
                            Catch ex As Exception

                            End Try

                        Case "BANK"
                            jest = False
                            podziel_opis.bank = wartosc
                        Case "TABELA"
                            jest = False
                            podziel_opis.tbl = wartosc
                    End Select

                End If


                wsk += 1
            End While



            ' jest reflects only the last segment. If that segment is not a known key, it becomes
            ' the extra description, e.g. "... | Tabela: A | note" gives opis "note".
            If jest Then
                wsk -= 1
                podziel_opis.opis = pozycje(wsk).Trim
            End If

        End If

    End Function

End Class
