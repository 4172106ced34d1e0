' Prints invoice pages, wraps text to a printed width, refreshes the invoice list, handles login
' and the help file, and spreads extra costs over the lines of a purchase document. The print
' helpers nlp and lastpage share the form fields count, strona and countstr with the page handler:
' nlp is called before each block of lines to check that it fits, and lastpage finishes the final
' page. GetLineText wraps each source line through GetNextWord, which keeps its cursor in form
' fields, so two wraps must not run interleaved. koszty_dodatkowe reads the selected document's
' header, asks fm_koszty for an amount and hands it to przelicz_dok_zak, which edits, saves and
' closes the document through the InsERT GT objects and then reloads the list.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports InsERT
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the footer of the final page. The page number appears only when more than one page was
    ''' printed, one line below countstr; the demo watermark follows. ph is not used.
    ''' </summary>
    Private Sub lastpage(ev As Printing.PrintPageEventArgs, ph As Short, topmargin As Short)
        Dim myFont As New Font("Arial", 10, GraphicsUnit.Point)
        Dim sb As New SolidBrush(Color.Black)
        Dim myFont1 As New Font("Arial", 26, FontStyle.Bold)
        Dim wysfontdemo As Short = myFont1.GetHeight(ev.Graphics)
        Dim sb2 As New SolidBrush(Color.LightGray)
        Dim demostr As String
        If strona > 1 Then
            'Numer strony
            demostr = "Strona " + strona.ToString.Trim
            ' Centred in a band 780 wide starting at x=20: x = 20 + (780 - width)/2, so a string
            ' 100 wide starts at 360.
            ev.Graphics.DrawString(demostr, myFont, sb, 20 + (780 - ev.Graphics.MeasureString(demostr, myFont).Width) / 2, countstr + myFont.GetHeight(ev.Graphics), New StringFormat)
        End If
        If demo Then
            'informacja o wersji DEMO
            demostr = "WERSJA DEMO"
            ' "WERSJA DEMO" has 11 characters, each drawn on its own row one font height apart, in
            ' columns at x 20, 400 and 750. The second copy starts (11+1) rows lower, leaving one
            ' empty row between the copies.
            For ii = 0 To demostr.Length - 1
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, 20, topmargin + ii * wysfontdemo, New StringFormat)
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (400), topmargin + ii * wysfontdemo, New StringFormat)
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (750), topmargin + ii * wysfontdemo, New StringFormat)
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, 20, (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (400), (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
                ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (750), (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
            Next
        End If
        ' The fonts and brushes are created on each call and released here.
        myFont.Dispose() : sb.Dispose() : myFont1.Dispose() : sb2.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the longest prefix of ln whose Arial 8 width stays strictly below sz, adding one
    ''' character at a time and stopping at the first character that would reach sz. An empty ln
    ''' gives "".
    ''' </summary>
    Private Function zmlinie(ln As String, ev As Printing.PrintPageEventArgs, sz As Short) As String
        Dim myFont As New Font("Arial", 8, GraphicsUnit.Point)
        Dim i As Short
        i = 0
        zmlinie = ""
        While i < ln.Length
            ' Each test measures the whole candidate prefix, not the single character, so the cost
            ' grows with the square of the line length.
            If ev.Graphics.MeasureString(zmlinie + ln.Substring(i, 1), myFont).Width < sz Then
                zmlinie = zmlinie + ln.Substring(i, 1)
            Else
                Exit Function
            End If
            i += 1
        End While
    End Function
    ''' <summary>
    ''' Reserves ile more lines on the current page and returns the new count. A break happens when
    ''' topmargin + (count + 3 + ile) * line height &gt;= ph, which keeps three lines free for the
    ''' footer. Example: topmargin 50, line height 16, ph 1100, count 60. With ile 2, 50 + 65*16 =
    ''' 1090, so the lines fit and count becomes 62. With ile 3, 50 + 66*16 = 1106, so the page
    ''' breaks.
    ''' </summary>
    Private Function nlp(ev As Printing.PrintPageEventArgs, ph As Short, topmargin As Short, ile As Byte) As Short
        Dim myFont As New Font("Arial", 10, GraphicsUnit.Point)
        Dim sb As New SolidBrush(Color.Black)
        Dim demostr As String
        Dim myFont1 As New Font("Arial", 26, FontStyle.Bold)
        Dim wysfontdemo As Short = myFont1.GetHeight(ev.Graphics)
        Dim sb2 As New SolidBrush(Color.LightGray)
        If topmargin + (count + 3 + ile) * myFont.GetHeight(ev.Graphics) >= ph Then
            'Kontynuacja na następnej stronie......
            demostr = "Kontynuacja na następnej stronie......"
            ev.Graphics.DrawString(demostr, myFont, sb, 20 + (780 - ev.Graphics.MeasureString(demostr, myFont).Width) / 2, countstr, New StringFormat)
            'Numer strony
            demostr = "Strona " + strona.ToString.Trim
            ' strona is advanced only after its number is drawn, so each page shows its own number
            ' and lastpage later prints the last one.
            strona += 1
            ev.Graphics.DrawString(demostr, myFont, sb, 20 + (780 - ev.Graphics.MeasureString(demostr, myFont).Width) / 2, countstr + myFont.GetHeight(ev.Graphics), New StringFormat)
            ' After a break, count restarts at 4 and the ile lines asked for are not added to it.
            ' A returned 4 tells the caller that a break happened.
            count = 4
            If demo Then
                'informacja o wersji DEMO
                demostr = "WERSJA DEMO"
                For ii = 0 To demostr.Length - 1
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, 20, topmargin + ii * wysfontdemo, New StringFormat)
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (400), topmargin + ii * wysfontdemo, New StringFormat)
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (750), topmargin + ii * wysfontdemo, New StringFormat)
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, 20, (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (400), (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
                    ev.Graphics.DrawString(demostr(ii), myFont1, sb2, (750), (topmargin + ii * wysfontdemo) + (demostr.Length + 1) * wysfontdemo, New StringFormat)
                Next
            End If
        Else
            count += ile
        End If
        myFont.Dispose() : sb.Dispose() : myFont1.Dispose() : sb2.Dispose()
        nlp = count
    End Function
    ''' <summary>
    ''' Needs a selected cell in dane. The document is loaded twice. The first load uses rate "1.0"
    ''' with no conversion, so fn_nrfw can read the header. The second load uses the rate from that
    ''' header and converts only when needed.
    ''' </summary>
    Private Sub preview_fakt()
        If dane.Rows.Count = 0 Or dane.CurrentCellAddress.X = -1 Or dane.CurrentCellAddress.Y = -1 Then
            ToolTip1.Show("Nie zaznaczono" + vbNewLine + "żadnej faktury", Me, 50, 150, 5000)
            Exit Sub
        End If
        linia = 1
        Dim dok_id As Integer = dane.CurrentRow.Cells(0).FormattedValue
        If load_dane_fakt(dok_id, "1.0", False) Then 'wczyta dane + nagłówek
            nrf = fn_nrfw()
            If nrf.blad Then Exit Sub
            Dim jestprzelicz As Boolean = True
            'sprawdzenie, czy kursy sie zgadzają
            If (nrf.wt_kurs = nrf.wt_kurs_org And nrf.wt_waluta = nrf.wt_waluta_org) Or (nrf.wt_kurs_org = 1 And nrf.wt_waluta_org = "PLN") Then
                jestprzelicz = False
            End If
            If load_dane_fakt(dok_id, nrf.wt_kursstr, jestprzelicz) Then  'pobiera towary z przeliczonego dokumentu
                Try
                    Dim podglad As New PrintPreviewDialog
                    podglad.Name = "printPreviewDialog1"
                    podglad.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
                    podglad.Document = ThePrintDocument
                    podglad.Enabled = True
                    podglad.MaximizeBox = True
                    podglad.Opacity = 1
                    podglad.TransparencyKey = Color.Empty
                    podglad.Visible = False
                    podglad.Width = 900
                    podglad.Height = 700
                    ' The print controller is saved before the preview and put back after it, so
                    ' whatever the preview sets on ThePrintDocument does not carry over to later
                    ' printing.
                    Dim pc = ThePrintDocument.PrintController
                    podglad.ShowDialog()
                    ThePrintDocument.PrintController = pc
                Catch ex2 As Exception
                    MsgBox("Nie udało się zainicjować wydruku. Opis błędu: " + ex2.Message)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps its position in pozycja_slowa between calls, and pozycja_poprzednia holds the position
    ''' from before the last call. reset starts again at 0, and ret rewinds to pozycja_poprzednia so
    ''' the last word is read again. A word is any run of non-alphanumeric characters, spaces
    ''' included, plus the following non-space run, so joining the words rebuilds the text.
    ''' </summary>
    Function GetNextWord(ByVal txt As String, Optional ByVal reset As Boolean = False, Optional ByVal ret As Boolean = False) As String
        Dim word As String = ""
        If ret Then
            pozycja_slowa = pozycja_poprzednia
            Return ""
        Else
            ' The old position is saved before any move, including a reset, so a ret call goes
            ' back one call whatever that call was.
            pozycja_poprzednia = pozycja_slowa
            ' A reset returns before txt is read, so GetLineText can pass Nothing here when the
            ' text has run out.
            If reset Then
                pozycja_slowa = 0
                Return ""
            End If
            ' Past the end the result is "", which GetLineText takes as the end of the source
            ' line.
            If pozycja_slowa >= txt.Length Then
                Return ""
            End If
            ' Traced on "  ab, cd": the first call returns "  ab," and the next returns " cd",
            ' each with its leading separators.
            While Not Char.IsLetterOrDigit(txt(pozycja_slowa))
                word += txt(pozycja_slowa)
                pozycja_slowa += 1
                If pozycja_slowa >= txt.Length Then
                    Return word
                End If
            End While
            While Not Char.IsWhiteSpace(txt(pozycja_slowa))
                word += txt(pozycja_slowa)
                pozycja_slowa += 1
                If pozycja_slowa >= txt.Length Then
                    Return word
                End If
            End While
            Return word
        End If
    End Function
    ''' <summary>
    ''' Splits txt into lines with StringReader and wraps each line into pieces narrower than Size
    ''' in the given font. The pieces are trimmed and joined with vbNewLine. An empty txt gives "".
    ''' </summary>
    Function GetLineText(ByVal txt As String, ByVal font As Font, ByVal Size As Short, ByVal ev As Printing.PrintPageEventArgs) As String
        Dim s As String = ""
        Dim _word As String = ""
        Dim _line As String = ""
        Dim word As String = ""
        Dim _str As New StringReader(txt)
        _word = _str.ReadLine()
        _line = ""
        word = ""
        GetNextWord(_word, True)
        While _word IsNot Nothing
            word = GetNextWord(_word)
            ' An empty line takes its first word even when that word is wider than Size, so
            ' such a word stands alone on its line instead of being read again for ever.
            While (ev.Graphics.MeasureString(_line + word, font).Width < Size Or _line = "") And word <> ""
                _line += word
                word = GetNextWord(_word)
            End While
            ' The word that did not fit is pushed back with ret, so the next pass starts a new
            ' line with it. Example: Size 100, "aaa" 60 wide and "aaa bbb" 120 wide. The line
            ' "aaa" is emitted, then " bbb" is read again onto an empty line and trimmed to "bbb".
            If ev.Graphics.MeasureString(_line + word, font).Width > Size And word <> "" Then
                GetNextWord(_word, False, True)
                s += _line.Trim & vbNewLine
                _line = ""
            End If
            ' An empty word means the source line is used up. The pending text is flushed, the
            ' next line is read and the cursor is reset. Blank source lines give blank output
            ' lines.
            If word = "" Then
                s += _line.Trim & vbNewLine
                _word = _str.ReadLine()
                word = ""
                _line = ""
                GetNextWord(_word, True)
            End If
        End While
        ' The final Trim removes the last vbNewLine and any blank lines at either end.
        GetLineText = s.Trim
        _str.Dispose()
    End Function
    Private Sub Odswiez_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles Odswiez.LinkClicked
        odswiez_sub()
    End Sub
    ''' <summary>
    ''' The warehouse index and both dates are saved before the reload and restored after it, so the
    ''' user's view survives whatever the loads do to these controls.
    ''' </summary>
    Private Sub odswiez_sub()
        'zapamietujemy połozenie
        Dim sela As Integer = mgx_combo.SelectedIndex
        Dim dt1t As Date = dt1.Value
        Dim dt2t As Date = dt2.Value
        'ładujemy magazyny
        load_magazyny(srv_db)
        'faktury
        load_faktury(srv_db)
        'odtwarzamy polozenie
        mgx_combo.SelectedIndex = sela
        dt1.Value = dt1t
        dt2.Value = dt2t
    End Sub
    Private Sub dane_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dane.KeyDown
        ' F5 in the grid runs the same save, reload and restore steps as odswiez_sub.
        If e.KeyValue = Keys.F5 Then
            'zapamietujemy połozenie
            Dim sela As Integer = mgx_combo.SelectedIndex
            Dim dt1t As Date = dt1.Value
            Dim dt2t As Date = dt2.Value
            'ładujemy magazyny
            load_magazyny(srv_db)
            'faktury
            load_faktury(srv_db)
            'odtwarzamy polozenie
            mgx_combo.SelectedIndex = sela
            dt1.Value = dt1t
            dt2.Value = dt2t
        End If
    End Sub
    ''' <summary>
    ''' Fills the login window with "surname first name" for each row of pracownicy and preselects
    ''' the row whose uz_id is 1. The window is shown modally and is expected to set loginok.
    ''' </summary>
    Private Sub check_login()
        Dim ii As Integer = 0
        Dim i As Integer = 0
        Dim myDataRow As DataRow
        Dim okno As New login
        Dim nazwa As String = ""
        login.gt_login.Items.Clear()
        loginok = False
        For Each myDataRow In pracownicy.Rows
            nazwa = myDataRow("uz_Nazwisko") + " " + myDataRow("uz_Imie")
            okno.gt_login.Items.Add(nazwa)
            ' If no row has uz_id 1, i stays 0 and the first entry is selected.
            If myDataRow("uz_id") = 1 Then i = ii
            ii += 1
        Next myDataRow
        okno.gt_login.SelectedIndex = i
        okno.liczba_prob = 0
        okno.ShowDialog(Me)
        okno.Dispose()
        ' End stops the whole application at once when login did not succeed.
        If loginok = False Then End
        Me.Show()
    End Sub
    Private Sub InstrukcjaObsługiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InstrukcjaObsługiToolStripMenuItem.Click
        Dim path As String
        ' The folder is taken from the first command-line argument with quotes removed. If that
        ' gives nothing, the current directory is used.
        path = System.IO.Path.GetDirectoryName(System.Environment.GetCommandLineArgs()(0).Replace(ControlChars.Quote, "").Trim())
        If String.IsNullOrEmpty(path) Then
            path = System.Environment.CurrentDirectory
        End If
        path = path + "\Instrukcja do Faktura wewnętrzna dla Subiekta GT.pdf"
        ' The help file opens only when the full path is under 250 characters and the file exists.
        ' A missing file does nothing and shows no message.
        If path.Length < 250 Then
            Try
                If System.IO.File.Exists(path) Then
                    System.Diagnostics.Process.Start(path)
                End If
            Catch ex As Exception
                blad("Błąd uruchomienia opisu", ex, Nothing, Nothing)
            End Try
        Else : blad("Zbyt długa ścieżka-katalog dostępu do pliku pomocy" + vbNewLine + path, Nothing, Nothing, Nothing)
        End If
    End Sub
    Private Sub tipshow(obj As Control, tekst As String)
        ' The tooltip is shown first for 1 ms and then again for 5000 ms at the same spot: half
        ' the control's width to the right of its left edge and 1.5 heights below its top, in form
        ' coordinates.
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + 1.5 * obj.Size.Height, 1)
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + 1.5 * obj.Size.Height, 5000)
    End Sub
    Private Sub bt_przelicz_Click(sender As Object, e As EventArgs) Handles bt_przelicz.Click
        koszty_dodatkowe()
    End Sub
    Private Sub menu_koszty_dodatkowe_Click(sender As Object, e As EventArgs) Handles menu_koszty_dodatkowe.Click
        koszty_dodatkowe()
    End Sub
    ''' <summary>
    ''' Runs the steps in order: a registry flag, where any value but "1" shows info_sfera and a
    ''' false result cancels; the licence level; the selection; reading the header; the amount
    ''' dialog; the demo limit. Only then is the document changed.
    ''' </summary>
    Private Sub koszty_dodatkowe()
        Dim dok_rekord As New DataTable
        If konfiguracja.ReadRegKey(False, "SOFTWARE\\RALSAZA\\SGTW", "sfera_info", "0").Trim <> "1" Then
            Dim info As New info_sfera
            info.ShowDialog(Me)
            Dim wynik As Boolean = info.wynik
            info.Close()
            info.Dispose()
            If Not wynik Then Exit Sub
        End If

        If WersjaUprawenien < 160 And (Not demo) Then blad("Wybrana opcja jest nie aktywna. Należy wykupić upgrade programu !", Nothing, Nothing, Nothing) : Exit Sub
        If dane.Rows.Count = 0 Or dane.CurrentCellAddress.X = -1 Or dane.CurrentCellAddress.Y = -1 Then
            ToolTip1.Show("Nie zaznaczono" + vbNewLine + "żadnej faktury", Me, 50, 150, 1)
            ToolTip1.Show("Nie zaznaczono" + vbNewLine + "żadnej faktury", Me, 50, 150, 5000)
            Exit Sub
        End If

        'odczyt wartości nagłówka wybranego dokumentu
        Dim dok_identyfikator As Integer = dane.CurrentRow.Cells(0).FormattedValue
        If sql_Select(myConnection, True, dok_rekord, "SELECT * FROM dbo.dok__dokument WHERE dok_id=" + dok_identyfikator.ToString, "Bład odczytu danych dokumentu", Nothing, 1500, Nothing) Then
            ' Exactly one header row is required; zero or several rows stop the method with a
            ' message.
            If dok_rekord.Rows.Count <> 1 Then
                blad("Wczytano następującą ilość dokumentów: " + dok_rekord.Rows.Count.ToString + vbNewLine + "Wskazuje to na uszkodzenie bazy danych", Nothing, Nothing, Nothing)
                Exit Sub
            End If
            Dim kd As New fm_koszty
            kd.cb_waluta.Items.Clear()
            kd.cb_waluta.Items.Add("PLN")
            Dim dok_wal As String = dok_rekord.Rows(0).Item("dok_Waluta").ToString.Trim
            Dim dok_wal_kurs As Double = dok_rekord.Rows(0).Item("dok_WalutaKurs")
            ' The document currency is offered only when it is not PLN and its rate is not 1. EUR
            ' at 4.3 is added and selected; EUR at 1 leaves PLN selected.
            If dok_wal <> "PLN" And dok_wal_kurs <> 1 Then
                kd.cb_waluta.Items.Add(dok_wal)
                kd.cb_waluta.SelectedIndex = 1
            Else
                kd.cb_waluta.SelectedIndex = 0  'pln
            End If
            kd.Ldok_wal = dok_wal
            kd.Ldok_kurs = dok_wal_kurs
            kd.tx_wartpsc.Text = "0.00"
            kd.przelicz()
            kd.ShowDialog()
            ' kwota keeps this start value unless the dialog is confirmed, and any value not above
            ' 0 leaves the document unchanged.
            Dim kwota As Double = -234
            Dim kwotadok As Double
            Dim dokwaluta_nazwa As String = ""
            Dim wartosc As Boolean
            If kd.wynik Then
                kwota = kd.kwota
                kwotadok = kd.kwotadok
                dokwaluta_nazwa = kd.cb_waluta.Text.Trim
                wartosc = kd.rb_koszty_wartosc.Checked
            End If
            kd.Dispose()
            If kwota > 0 Then
                ' The demo limit is checked against kwota, the amount in the currency chosen in
                ' the dialog. kwotadok, the amount in the document currency, is what gets spread.
                If demo And kwota > 20 Then
                    blad("Wersja demonstracyjna. Koszty nie mogą być większe niż 20.00 " + dokwaluta_nazwa, Nothing, Nothing, Nothing)
                    Exit Sub
                Else
                    If przelicz_dok_zak(dok_identyfikator, kwotadok, wartosc, dok_wal) Then
                        tipshow(bt_przelicz, "Gotowe...")
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Spreads kwdok over the document's lines by net value (wartosc True) or by quantity, rounding
    ''' each share to 2 decimals. The rounding leftover goes to one chosen line. The original price
    ''' and the added cost are written into each line's Opis and a summary into Uwagi, then the
    ''' document is saved. Returns False on any failure.
    ''' </summary>
    Private Function przelicz_dok_zak(iddok As Integer, kwdok As Double, wartosc As Boolean, dok_wal As String) As Boolean
        Dim wynik As Boolean
        Dim gtObiekt As New GT
        Dim subiektGT As Subiekt = Nothing
        Dim dokument As SuDokument = Nothing
        Dim poz As SuPozycja
        Dim suma_ilosci As Double = 0
        ' The start value is above any real quantity, so the first line always becomes the
        ' minimum.
        Dim suw_min As Double = 100000000000000000
        Dim suw_min_lp As Integer = 0
        Dim suw_min_cena As Double = 0
        Dim suw_min_opis As String = ""
        Dim kwotaoryg_wal As Double = 0
        Dim cenanetto As Double = 0
        Dim dopłposzcena As Double = 0
        Dim obcyzapis As String = ""
        Dim kwotadopl As Double = 0
        Dim wartnettprzel As Double = 0
        Dim roznica As Double = 0
        wynik = True
        'ustawienie właściwości
        gtObiekt.Baza = srv_db
        gtObiekt.Serwer = srv_name.Trim
        gtObiekt.Operator = gt_login
        gtObiekt.OperatorHaslo = gt_pass
        ' A login of "winauth" selects Windows authentication; any other login uses mixed mode
        ' with srv_login and srv_pass.
        If srv_login.Trim = "winauth" Then
            gtObiekt.Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows
        Else
            gtObiekt.Autentykacja = AutentykacjaEnum.gtaAutentykacjaMieszana
            gtObiekt.Uzytkownik = srv_login.Trim
            gtObiekt.UzytkownikHaslo = srv_pass.Trim
        End If
        Try
            'uruchomienie subiekta GT
            subiektGT = gtObiekt.Uruchom(0, 2)
            If IsNothing(subiektGT) = True Then blad("Nie wybrano podmiotu mającego uruchomioną Sferę GT", Nothing, Nothing, Nothing) : Return False
            subiektGT.Okno.Widoczne = False
        Catch ex As Exception
            blad("Błąd uruchomienia Insert GT", ex, Nothing, Nothing) : Return False
        End Try
        Try
            dokument = subiektGT.SuDokumentyManager.WczytajDokument(iddok)
            For Each poz In dokument.Pozycje
                wartnettprzel += poz.WartoscNettoPoRabacie
                suma_ilosci += poz.IloscJm
                ' The first pass sums the net values and quantities and picks the line that will
                ' take the rounding leftover: the smallest quantity, with ties going to the larger
                ' net value. For quantities 2, 1, 1 with values 50, 30, 80, the third line is
                ' chosen.
                If poz.IloscJm < suw_min Then
                    suw_min = poz.IloscJm
                    kwotaoryg_wal = poz.WartoscNettoPoRabacie
                    suw_min_lp = poz.Lp
                    suw_min_opis = poz.Opis.ToString.Trim
                    suw_min_cena = poz.CenaNettoPoRabacie
                Else
                    If suw_min = poz.IloscJm And kwotaoryg_wal < poz.WartoscNettoPoRabacie Then
                        suw_min = poz.IloscJm
                        kwotaoryg_wal = poz.WartoscNettoPoRabacie
                        suw_min_cena = poz.CenaNettoPoRabacie
                        suw_min_opis = poz.Opis.ToString.Trim
                        suw_min_lp = poz.Lp
                    End If
                End If
            Next
            'wyliczmy procentowy rozkład wartości dokumentu
            dokument.AutoPrzeliczanie = True
            roznica = 0
            For Each poz In dokument.Pozycje
                obcyzapis = poz.Opis.ToString.Trim
                If Not String.IsNullOrEmpty(obcyzapis) Then obcyzapis = obcyzapis + " | " Else obcyzapis = ""
                cenanetto = poz.CenaNettoPoRabacie
                obcyzapis = obcyzapis + "Cena org.: " + cenanetto.ToString("### ### ### ##0.00").Trim + " " + dok_wal
                If wartosc Then
                    ' Example: kwdok 10 over net values 60 and 40 gives 6.00 and 4.00. By
                    ' quantity, with 1 and 2 units, it gives 3.33 and 6.67. Three equal lines get
                    ' 3.33 each, a total of 9.99, and the remaining 0.01 is handled after
                    ' Przelicz.
                    kwotadopl = Math.Round(((poz.WartoscNettoPoRabacie / wartnettprzel) * kwdok), 2)
                Else
                    kwotadopl = Math.Round(((poz.IloscJm / suma_ilosci) * kwdok), 2)
                End If
                poz.WartoscNettoPoRabacie += kwotadopl
                ' The per-unit extra is read back as the line's price after the change minus the
                ' price saved before it.
                dopłposzcena = poz.CenaNettoPoRabacie - cenanetto
                obcyzapis = obcyzapis + ", doliczone koszty: " + dopłposzcena.ToString("### ### ### ##0.00").Trim + " " + dok_wal
                ' Opis is cut to 254 characters.
                poz.Opis = Strings.Left(obcyzapis, 254)
            Next
            dokument.AutoPrzeliczanie = True
            dokument.Przelicz()
            roznica = 0
            'sprawdzenie  roznicy zaokraglen
            For Each poz In dokument.Pozycje
                roznica += poz.WartoscNettoPoRabacie
            Next
            ' roznica = original net + kwdok - new net, rounded. Example: 100 + 10 - 109.99 =
            ' 0.01, which is added to the chosen line.
            roznica = Math.Round(((wartnettprzel + kwdok) - roznica), 2)
            If roznica <> 0 Then
                For Each poz In dokument.Pozycje
                    If poz.Lp = suw_min_lp Then
                        ' The text is rebuilt from the Opis and price saved in the first pass,
                        ' because the second pass has already rewritten this line's Opis.
                        obcyzapis = IIf(String.IsNullOrEmpty(suw_min_opis), "", suw_min_opis + " | ")
                        obcyzapis = obcyzapis + "Cena org.: " + suw_min_cena.ToString("### ### ### ##0.00").Trim + " " + dok_wal
                        ' If the correction would leave the line at 0.01 or less, its value is set
                        ' to 0.01.
                        If poz.WartoscNettoPoRabacie + roznica > 0.01 Then
                            poz.WartoscNettoPoRabacie += roznica
                        Else : poz.WartoscNettoPoRabacie = 0.01
                        End If
                        dopłposzcena = Math.Round((poz.CenaNettoPoRabacie - suw_min_cena), 2)
                        obcyzapis = obcyzapis + ", doliczone koszty: " + dopłposzcena.ToString("### ### ### ##0.00").Trim + " " + dok_wal
                        poz.Opis = obcyzapis
                        Exit For
                    End If
                Next
            End If
            ' The reported extra is the saved net total minus the original, so it includes the
            ' rounding correction.
            dopłposzcena = Math.Round((dokument.WartoscNetto - wartnettprzel), 2)
            obcyzapis = "Wartość oryginalna dokumentu: " + wartnettprzel.ToString("### ### ### ### ##0.00").Trim + " " + dok_wal + ",  wartość doliczonych kosztów dodatkowych: " + dopłposzcena.ToString("### ### ### ### ##0.00").Trim + " " + dok_wal
            If Not String.IsNullOrEmpty(dokument.Uwagi.ToString.Trim) Then
                ' Uwagi is cut to 499 characters; an existing note keeps the summary in brackets
                ' after it.
                dokument.Uwagi = Strings.Left(dokument.Uwagi + "  (" + obcyzapis + ")", 499)
            Else : dokument.Uwagi = Strings.Left(obcyzapis, 499)
            End If
            dokument.Zapisz()
            dokument.Zamknij()
            wynik = True
        Catch ex As Exception
            obcyzapis = ex.Message
            ' On error the document is closed without Zapisz, and the method reports failure.
            If dokument IsNot Nothing Then dokument.Zamknij()
            blad("Błąd modyfikacji cen dokumentu. Opis błędu: " + obcyzapis, Nothing, Nothing, Nothing)
            wynik = False
        End Try
        ' GT is closed in its own Try. A failure there makes the result False even when the
        ' document was saved.
        Try
            If subiektGT IsNot Nothing Then subiektGT.Zakoncz()
        Catch ex As Exception
            wynik = False
        End Try
        ' The list is reloaded after both success and failure; only the early returns when
        ' starting GT skip the reload.
        odswiez_sub()
        Return wynik
    End Function
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True, that is, when the form is disposed
        ' from code and not by the finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
