' The rules, branches and error paths the jobs rest on.
Imports System.Drawing.Printing
Imports lanretix

''' <summary>
''' Most tests here build Form1, konfiguracja or fm_koszty directly without running the program and
''' call private members through Fn. Those that call Start go through the full startup and rely on
''' Dispose to close what they opened.
''' </summary>
Public Class Rules
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Zamknij()
    End Sub

    <Fact> Public Sub AmountInWords()
        ' The expected words below assume a comma as the current culture's decimal separator; this
        ' check fails first if the machine's culture differs.
        Assert.Equal(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Dim f As New Form1
        Dim s = Function(v As Double) CStr(f.Slownie(v, False, True, "PLN", "gr"))
        Assert.Equal("zero PLN zero gr", s(0))
        Assert.Equal("zero PLN pięć gr", s(0.05))
        Assert.Equal("dwanaście PLN piętnaście gr", s(12.15))
        ' 12.5 reads as fifty hundredths, so the fraction is taken as two digits.
        Assert.Equal("dwanaście PLN pięćdziesiąt gr", s(12.5))
        Assert.Equal("jeden tysiąc PLN zero gr", s(1000))
        Assert.Equal("dwa tysiące trzysta PLN zero gr", s(2300))
        ' The thousands word follows the count: tysiąc for 1, tysiące for 2 to 4 (2300, 22000),
        ' and tysięcy for 5 and up as well as for 12000, where the teens take it.
        Assert.Equal("pięć tysięcy PLN zero gr", s(5000))
        Assert.Equal("dwanaście tysięcy PLN zero gr", s(12000))
        Assert.Equal("dwadzieścia dwa tysiące PLN zero gr", s(22000))
        Assert.Equal("jeden milion PLN zero gr", s(1000000))
        Assert.Equal("dwa miliony pięćset tysięcy PLN zero gr", s(2500000))
        ' For 5000017.08 the zero thousands group names no thousands word, and the hundredths 08
        ' read as eight.
        Assert.Equal("pięć milionów siedemnaście PLN osiem gr", s(5000017.08))
        Assert.Equal("minus jeden tysiąc dwieście trzydzieści cztery PLN pięćdziesiąt sześć gr", s(-1234.56))
        ' Without the currency arguments the two parts are joined by "kropka" and no units are
        ' named.
        Assert.Equal("dwanaście kropka piętnaście", f.Slownie(12.15))
        Assert.Equal("zero kropka zero", f.Slownie(0))
    End Sub

    <Fact> Public Sub NotesReadBack()
        Dim f As New Form1
        Dim dzis = New Date(2026, 3, 1)
        ' The note is split on " | " into its labelled parts. The rate "4,2512" comes back with a
        ' dot, and the unlabelled last part becomes opis.
        Dim o As Form1.KursOpis = Fn(f, "podziel_opis", "Faktura wewnętrzna: 7/2026 | Kurs: 4,2512 | Data: 2026-02-03 | Bank: Bank Przykładowy S.A. | Tabela: 034/B/BPR/2026 | Dostawa pilna", dzis)
        Assert.Equal({"7/2026", "4.2512", "Bank Przykładowy S.A.", "034/B/BPR/2026", "Dostawa pilna"}, {o.numer, o.kurs, o.bank, o.tbl, o.opis})
        Assert.Equal(New Date(2026, 2, 3), o.dt)
        ' As fn_nrfw writes it (trailing separator), with a rate that is no number and a date that is no date.
        o = Fn(f, "podziel_opis", "Faktura wewnętrzna: A1 | Kurs: abc | Data: jutro | ", dzis)
        ' A rate that is no number stays empty, a date that is no date makes dt fall back to the
        ' date passed in, and the trailing separator leaves opis empty.
        Assert.Equal({"A1", "", "", "", ""}, {o.numer, o.kurs, o.bank, o.tbl, o.opis})
        Assert.Equal(dzis, o.dt)
        ' A note of the user's own is not read.
        o = Fn(f, "podziel_opis", "Dostawa w dwóch partiach | Kurs: 4.1", dzis)
        ' A note that does not start with the invoice label is not split, even if it has a "Kurs:"
        ' part.
        Assert.Equal({"", "", ""}, {o.numer, o.kurs, o.opis})
    End Sub

    <Fact> Public Sub PasswordCodeAndStartArgument()
        Dim k As New konfiguracja
        For Each p In {"demo", "", "P@ss w0rd;Z~x", New String("q"c, 40)}
            Dim kod = konfiguracja.passcode(p)
            ' The code is 2 + 2 × max(length, 20) characters long: "demo", "" and the 13-character
            ' password give 42, and the 40-character one gives 82.
            Assert.Equal(2 + 2 * Math.Max(p.Length, 20), kod.Length)
            Assert.Equal(p, k.passdecode(kod))
        Next
        ' A 45-character password comes back only 40 characters long.
        Assert.Equal(New String("a"c, 40), k.passdecode(konfiguracja.passcode(New String("a"c, 45))))
        ' A code cut to 9 characters, or one of just two, decodes to the empty string instead of
        ' failing.
        Assert.Equal("", k.passdecode(konfiguracja.passcode("demo").Substring(0, 9)))
        Assert.Equal("", k.passdecode("ab"))
        ' hex2str reads two hex digits per character, in either case, and a pair with a non-hex
        ' digit gives "".
        Assert.Equal("A" & Chr(254) & "B", konfiguracja.hex2str("41FE42"))
        Assert.Equal("JK", konfiguracja.hex2str("4a4B"))
        Assert.Equal("", konfiguracja.hex2str("4G"))
    End Sub

    <Fact> Public Sub SqlSelectReplacesOrKeeps()
        Dim t As New DataTable
        t.Columns.Add("x") : t.Rows.Add("1")
        Using c = Polacz()
            ' On success, the table's old column x and its row are replaced by the query's columns
            ' and rows.
            Assert.True(Wspolne_RALSAZA.sql_Select(c, False, t, "select mag_Id, mag_Symbol from sl_magazyn order by mag_Id", "opis"))
            Assert.Equal({"mag_Id", "mag_Symbol"}, t.Columns.Cast(Of DataColumn).Select(Function(d) d.ColumnName))
            Assert.Equal({"MAG", "MAG-LDZ"}, t.Rows.Cast(Of DataRow).Select(Function(r) r(1).ToString))
            ' On a failing query, sql_Select returns False and leaves the table as the last
            ' successful call filled it.
            Assert.False(Wspolne_RALSAZA.sql_Select(c, False, t, "select nic from brak", "opis"))
            Assert.Equal(2, t.Rows.Count)
            Assert.Equal("mag_Symbol", t.Columns(1).ColumnName)
            ' With pokaz_blad the error is shown: the description, the server's message, server and database.
            Dim w As Boolean = True
            ' With pokaz_blad the error is a modal message, which blocks the calling thread.
            ' sql_Select therefore runs on its own thread while this one answers the message, and
            ' the thread is joined before its result is read.
            Dim th As New Thread(Sub() w = Wspolne_RALSAZA.sql_Select(c, True, t, "select nic from brak", "Błąd testowy", Nothing, 30, Nothing))
            th.Start()
            Dim tekst = Potwierdz("Błąd testowy")
            th.Join()
            Assert.False(w)
            Assert.Contains(Environment.NewLine & "Opis błędu: ", tekst)
            ' The message ends with the server as typed and the connection's database.
            Assert.EndsWith("Serwer: " & Serwer & ", baza danych: " & Alfa, tekst)
        End Using
    End Sub

    <Fact> Public Sub CostAmountConversion()
        ' The invoice is in EUR at a rate of 4.3, and the amount may be typed either in PLN or in
        ' the invoice's currency.
        Dim k As New fm_koszty With {.Ldok_wal = "EUR", .Ldok_kurs = 4.3}
        Dim cb = Ctl(Of ComboBox)(k, "cb_waluta"), tx = Ctl(Of TextBox)(k, "tx_wartpsc")
        cb.Items.AddRange({"PLN", "EUR"})
        cb.SelectedIndex = 0
        ' 430,00 PLN at 4.3 gives kwotadok 100,00 EUR, shown padded in the label.
        tx.Text = "430,00" : k.przelicz()
        Assert.Equal({430.0, 100.0}, {k.kwota, k.kwotadok})
        Assert.Matches("^= w walucie dokumentu: +100,00 EUR$", Ctl(Of Label)(k, "lb_kwota_dok").Text)
        tx.Text = "100" : k.przelicz()
        ' 100 PLN / 4.3 = 23.2558..., kept as 23.26.
        Assert.Equal(23.26, k.kwotadok)
        cb.SelectedIndex = 1
        tx.Text = "1 234,50" : k.przelicz()
        ' In the invoice's own currency nothing is converted, and "1 234,50" with a space as
        ' thousands separator is accepted.
        Assert.Equal({1234.5, 1234.5}, {k.kwota, k.kwotadok})
        tx.Text = "-5" : k.przelicz()
        ' A negative amount is taken as zero in both fields.
        Assert.Equal({0.0, 0.0}, {k.kwota, k.kwotadok})
    End Sub

    <Fact> Public Sub InvoiceDataBranches()
        ' The form gets its own connection and is never shown. load_dane_fakt fills Form1's shared
        ' tables (pozycje, vat, dtwarwal, dokument), which the asserts read.
        Dim f As New Form1 With {.myConnection = Polacz()}
        Dim wczytaj = Function(id As Long, kurs As String, wal As Boolean) CBool(Fn(f, "load_dane_fakt", id, kurs, wal))
        Dim suma = Function(t As DataTable, k As String) t.Rows.Cast(Of DataRow).Sum(Function(r) CDbl(r(k)))
        ' The header net and VAT of every document are read before any load, so the expectations
        ' do not depend on what the loads compute.
        Dim naglowek = Tabela("select dok_Id, dok_WartNetto, dok_WartVat from dok__dokument").Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r(0)), Function(r) {CDbl(r(1)), CDbl(r(2))})
        Try
            ' The invoice's own rate: stored lines, VAT table and totals.
            Assert.True(wczytaj(1, "1.0", False))
            Assert.Equal(7, Form1.pozycje.Rows.Count)
            Assert.Equal({"23%", "8%", "5%", "0%"}, Form1.vat.Rows.Cast(Of DataRow).Select(Function(r) r("vat_nazwa").ToString))
            ' At the invoice's own rate, the net total equals the stored header net to 2 decimals.
            Assert.Equal(naglowek(1)(0), CDbl(Form1.dtwarwal.Rows(0)("dok_WartNetto")), 2)
            ' Another rate (4.0): line prices from the currency price less discount, totals from the VAT rows.
            Assert.True(wczytaj(1, "4.0000", True))
            ' At rate 4.0, the first line's net price is 4750.00.
            Assert.Equal(4750.0, CDbl(Form1.pozycje.Rows(0)("ob_CenaNetto")), 2)
            Assert.Equal(suma(Form1.vat, "vt_wartnetto"), CDbl(Form1.dtwarwal.Rows(0)("dok_WartNetto")), 2)
            ' The net total at 4.0 must lie within 0.5 of the stored net rescaled from 4.3125 to
            ' 4.0. It is summed from the VAT rows rather than rescaled, so the two may differ by
            ' rounding, hence the tolerance.
            Assert.InRange(CDbl(Form1.dtwarwal.Rows(0)("dok_WartNetto")) - naglowek(1)(0) / 4.3125 * 4, -0.5, 0.5)
            ' dok_Typ 5 (correction): the header rescaled from its own rate.
            Assert.True(wczytaj(8, "4.0000", True))
            ' For correction document 8, the header net is the stored one divided by 4.3012,
            ' multiplied by 4 and rounded to 2 decimals.
            Assert.Equal(Math.Round(naglowek(8)(0) / 4.3012 * 4, 2), CDbl(Form1.dokument.Rows(0)("dok_WartNetto")), 2)
            Assert.Equal(23.0, CDbl(Form1.pozycje.Rows(0)("ob_VatProc")))
            ' dok_Podtyp 2: lines from the final view.
            Assert.True(wczytaj(4, "1.0", False))
            ' Document 4 loads 5 lines, and only the 23% and 5% VAT rows.
            Assert.Equal(5, Form1.pozycje.Rows.Count)
            Assert.Equal({"23%", "5%"}, Form1.vat.Rows.Cast(Of DataRow).Select(Function(r) r("vat_nazwa").ToString))
            ' sprzcen: VAT from the converted net, totals the sums of the VAT rows.
            Form1.sprzcen = True
            Assert.True(wczytaj(1, "4.0000", True))
            For Each r As DataRow In Form1.vat.Rows
                Assert.Equal(Math.Round(CDbl(r("vt_wartnetto")) * CDbl(r("vat_nazwa").ToString.TrimEnd("%"c)) / 100, 2), CDbl(r("vt_wartvat")), 2)
            Next
            Assert.Equal(suma(Form1.vat, "vt_wartvat"), CDbl(Form1.dtwarwal.Rows(0)("dok_WartVat")), 2)
            Assert.Equal(suma(Form1.vat, "vt_wartvat"), CDbl(Form1.dokument.Rows(0)("dok_WartVat")), 2)
        Finally
            ' sprzcen is shared, so it is reset even when an assert fails, and the connection
            ' handed to the form is closed here.
            Form1.sprzcen = False
            f.myConnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The rate dialog of invoice 2 is used for each bank and rate type. The bank is chosen before
    ''' the type, both on the dialog's thread, and the rate and table boxes are read in the same
    ''' call.
    ''' </summary>
    <Fact> Public Sub RateLookupByType()
        Dim f1 = Start()
        Zaznacz(f1, 2)
        Klik(Ctl(Of Button)(f1, "druk_fakt"))
        Dim fv = Czekaj(Of Fvwnumer)()
        Dim kurs = Function(typ As Integer, bank As String)
                       Return Ui(fv, Function()
                                         Ctl(Of ComboBox)(fv, "cbank").SelectedItem = bank
                                         Ctl(Of ComboBox)(fv, "ckur").SelectedIndex = typ
                                         Return Ctl(Of TextBox)(fv, "txtkurs").Text & " " & Ctl(Of TextBox)(fv, "ctabela").Text
                                     End Function)
                   End Function
        Dim rok = Now.Year
        ' USD on 10 January, bank 2: sale 3.9712+0.06, mid +0.0125, purchase -0.035; bank 1: mid, ×1.01, ×0.99.
        Assert.Equal("4.0312 010/B/BPR/" & rok, kurs(0, "Bank Przykładowy S.A."))
        Assert.Equal("3.9837 010/B/BPR/" & rok, kurs(1, "Bank Przykładowy S.A."))
        Assert.Equal("3.9362 010/B/BPR/" & rok, kurs(2, "Bank Przykładowy S.A."))
        Assert.Equal("3.9315 010/A/NBP/" & rok, kurs(2, "Narodowy Bank Polski"))
        Assert.Equal("3.9712 010/A/NBP/" & rok, kurs(1, "Narodowy Bank Polski"))
        ' A day without a table: the warning, no table, the rate kept.
        Ui(fv, Sub()
                   Ctl(Of DateTimePicker)(fv, "cdata").Value = New Date(rok, 1, 2)
                   ' Leave is raised by reflection because no focus change happens here; the table
                   ' lookup for the new date is expected from it.
                   Fn(fv, "cdata_Leave", fv, EventArgs.Empty)
               End Sub)
        Assert.True(Ui(fv, Function() Ctl(Of Label)(fv, "lt9").Visible))
        Assert.Equal("", Ui(fv, Function() Ctl(Of TextBox)(fv, "ctabela").Text))
        ' The rate from the previous lookup, bank 1's 3.9712, stays in the box.
        Assert.Equal("3.9712", Ui(fv, Function() Ctl(Of TextBox)(fv, "txtkurs").Text))
        Klik(Ctl(Of Button)(fv, "Cancel_Button"))
    End Sub

    <Fact> Public Sub CostSpreadByQuantityAndLeftover()
        Dim f1 = Start()
        ' Runs on the form's thread for invoice 7 with 10.00 EUR and False, and must return True.
        Assert.True(Ui(f1, Function() CBool(Fn(f1, "przelicz_dok_zak", 7, 10.0, False, "EUR"))))
        ' 10.00 by quantity (20, 6, 14, 3 of 43): 4.65 + 1.40 + 3.26 + 0.70 = 10.01; the least quantity gives back 0.01.
        Dim oczekiwane = {280D + 4.65D, 468D + 1.4D, 119D + 3.26D, 146.4D + 0.69D}.Select(Function(v) Math.Round(v * 4.289D, 2, MidpointRounding.AwayFromZero))
        ' The quantity shares are 10 × 20/43 = 4.651 → 4.65, 10 × 6/43 = 1.395 → 1.40, 10 × 14/43
        ' = 3.256 → 3.26 and 10 × 3/43 = 0.698 → 0.70.
        Dim t = Tabela("select ob_WartNetto, ob_Opis from dok_pozycja where ob_DokHanId=7 order by ob_Id")
        Assert.Equal(oczekiwane, t.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
        ' The fourth line's note gives unit values: 146.40 / 3 = 48.80 EUR original price and 0.69
        ' / 3 = 0.23 EUR of costs.
        Assert.Equal("Cena org.: 48,80 EUR, doliczone koszty: 0,23 EUR", t.Rows(3)(1))
        ' The invoice note ends with the whole amount spread, 10,00 EUR, not with the sum of the
        ' shares.
        Assert.EndsWith("wartość doliczonych kosztów dodatkowych: 10,00 EUR", CStr(Wartosc("select dok_Uwagi from dok__dokument where dok_Id=7")))
    End Sub

    ' Page breaks, drawn on bitmaps (the preview's surface; Mono's print surface misplaces text, a limit of the
    ' platform). nlp keeps three lines free for the footer: what fits advances count; what does not draws
    ' "Kontynuacja..." and the page's number, advances strona and restarts count at 4. lastpage numbers only
    ' a page after the first. Through ThePrintDocument: FZ 1 is one page, FZ 5's 70 lines run over pages.
    <Fact> Public Sub PageBreaksOfLongInvoice()
        Dim f1 = Start()
        ' A blank 850 × 1100 bitmap is the page. h is the height of a 10-point Arial line on it,
        ' ph puts the page bottom 40 such lines below the 20-pixel margin, and countstr, two lines
        ' above ph, is where the footer's first row starts.
        Using bmp As New Bitmap(850, 1100), g = Graphics.FromImage(bmp)
            Dim ev As New PrintPageEventArgs(g, Rectangle.Empty, New Rectangle(0, 0, 850, 1100), New PageSettings)
            Dim h = New Font("Arial", 10, GraphicsUnit.Point).GetHeight(g)
            Dim ph = CShort(Math.Floor(20 + 40 * h))
            Dim nlp = Function(count As Short, ile As Byte)
                          ' nlp reads the line count from the form's field, so each call sets that
                          ' field first.
                          f1.count = count
                          Return CShort(Fn(f1, "nlp", ev, ph, CShort(20), ile))
                      End Function
            f1.countstr = CInt(ph - 2 * h) : f1.strona = 1
            g.Clear(Color.White)
            ' The page holds 40 lines below the margin: 34 + 2 more + 3 free fit, 35 + 2 + 3 do not.
            Assert.Equal(CShort(36), nlp(34, 2))
            ' The fitting case draws nothing on the page and keeps strona at 1.
            Assert.Equal({0, 1}, {Czarne(bmp, 0, 1100), f1.strona})
            Assert.Equal(CShort(4), nlp(35, 2))
            Assert.Equal(2, f1.strona)
            ' After the break nothing lies above the footer, and both footer rows hold black
            ' pixels: "Kontynuacja..." in the first and the page number in the second.
            Assert.Equal({0, 1, 1}, {Czarne(bmp, 0, f1.countstr - 1), Math.Sign(Czarne(bmp, f1.countstr, f1.countstr + h)), Math.Sign(Czarne(bmp, f1.countstr + h, f1.countstr + 2 * h))})
            g.Clear(Color.White)
            Fn(f1, "lastpage", ev, ph, CShort(20))
            ' On page 2, lastpage draws the page number into the footer's second row; on page 1,
            ' below, it draws nothing at all.
            Assert.Equal(1, Math.Sign(Czarne(bmp, f1.countstr + h, f1.countstr + 2 * h)))
            g.Clear(Color.White) : f1.strona = 1
            Fn(f1, "lastpage", ev, ph, CShort(20))
            Assert.Equal(0, Czarne(bmp, 0, 1100))
        End Using
        ' Invoice 1 prints as one page: strona 1, no more pages and no footer text.
        Assert.Equal({({1, 0, 0, 0, 0})}, Drukuj(f1, 1))
        Dim dluga = Drukuj(f1, 5)
        Dim n = dluga.Count
        Assert.InRange(n, 2, 10)
        For i = 0 To n - 2
            Assert.Equal({i + 2, 1, 1, 1}, dluga(i).Take(4))
            ' The lines done grow from page to page and stay at 69 or fewer, so at least one of
            ' the 70 lines is left for the last page.
            Assert.InRange(dluga(i)(4), If(i = 0, 1, dluga(i - 1)(4) + 1), 69)
        Next
        ' The last page has no continuation text but is numbered, being after the first.
        Assert.Equal({n, 0, 0, 1, 0}, dluga(n - 1))
    End Sub

    ' GetLineText wraps the names and the amount in words on the printout: a blank line stays with the text
    ' after it, and a word wider than the line stands alone on its own line.
    <Fact> Public Sub LineWrapKeepsBlankLinesAndLongWords()
        Dim f As New Form1
        Dim g = Graphics.FromImage(New Bitmap(10, 10)), font As New Font("Arial", 10, GraphicsUnit.Point)
        Dim ev As New PrintPageEventArgs(g, Rectangle.Empty, Rectangle.Empty, New PageSettings)
        ' Both line breaks are kept, leaving the empty line between the two words.
        Assert.Equal("Müller" & vbCrLf & vbCrLf & "Maschinenbau", f.GetLineText("Müller" & vbCrLf & vbCrLf & "Maschinenbau", font, 300, ev))
        Dim dlugie = New String("W"c, 60), wynik As String = Nothing
        ' The long word runs on a background thread with a 10-second join, so a wrap that never
        ' ends fails this test instead of hanging the run.
        Dim th As New Thread(Sub() wynik = f.GetLineText("Firma " & dlugie & " GmbH", font, 300, ev)) With {.IsBackground = True}
        th.Start()
        Assert.True(th.Join(10000), "a word wider than the line is wrapped for ever")
        ' The 60-character word stands alone between "Firma" and "GmbH".
        Assert.Equal("Firma" & vbCrLf & dlugie & vbCrLf & "GmbH", wynik)
    End Sub

    ' Black pixels of the rows y0 to y1 (the watermark is light grey).
    Private Shared Function Czarne(bmp As Bitmap, y0 As Single, y1 As Single) As Integer
        Dim n = 0
        ' Rows run from ceil(y0) up to, but not including, floor(y1), clipped to the bitmap's
        ' height. A pixel counts as black when its red value is below 100.
        For y = CInt(Math.Ceiling(y0)) To Math.Min(CInt(Math.Floor(y1)), bmp.Height) - 1
            For x = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).R < 100 Then n += 1
            Next
        Next
        Return n
    End Function

    ' Prints invoice id (its own rate, PLN) through ThePrintDocument onto bitmaps; for each page: strona,
    ' more pages, "Kontynuacja..." drawn, page number drawn (1 or 0), and the lines done if more pages follow.
    Private Shared Function Drukuj(f1 As Form1, id As Integer) As List(Of Integer())
        Zaznacz(f1, id)
        Dim doc As PrintDocument = M(f1, "ThePrintDocument")
        Dim pc As New PreviewPrintController
        Dim stan As New List(Of Integer())
        ' The handler runs after any PrintPage handler added earlier, so it records strona and
        ' HasMorePages as those left them. The two footer slots stay 0 here and are filled later
        ' from the page images.
        Dim zapisz As PrintPageEventHandler = Sub(s, e) stan.Add({f1.strona, If(e.HasMorePages, 1, 0), 0, 0, If(e.HasMorePages, f1.lpp, 0)})
        Ui(f1, Sub()
                   ' Loading, setting the number and printing all run in one Invoke on the form's
                   ' thread. Handler and controller are removed in Finally, so a later Drukuj or
                   ' print starts without them.
                   Fn(f1, "load_dane_fakt", CLng(id), "1.0", False)
                   f1.nrf = New Form1.Kurs With {.nrf = id & "/T", .wt_kurs = 1, .wt_waluta = "PLN"}
                   f1.linia = 1
                   doc.PrintController = pc
                   AddHandler doc.PrintPage, zapisz
                   Try
                       doc.Print()
                   Finally
                       RemoveHandler doc.PrintPage, zapisz
                       doc.PrintController = Nothing
                   End Try
               End Sub)
        ' PreviewPrintController kept each page as an image, and there must be exactly one
        ' recorded PrintPage call per image.
        Dim strony = pc.GetPreviewPageInfo
        Assert.Equal(strony.Length, stan.Count)
        For i = 0 To stan.Count - 1
            Dim bmp = DirectCast(strony(i).Image, Bitmap)
            Dim h = New Font("Arial", 10, GraphicsUnit.Point).GetHeight(Graphics.FromImage(bmp))
            ' Each page image is checked in the footer's two rows, giving 1 when anything black
            ' was drawn there.
            stan(i)(2) = Math.Sign(Czarne(bmp, f1.countstr, f1.countstr + h))
            stan(i)(3) = Math.Sign(Czarne(bmp, f1.countstr + h, f1.countstr + 2 * h))
        Next
        Return stan
    End Function
End Class
