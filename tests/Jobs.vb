' One test per job of JOBS.md, each from its start on the demo data, the way a user runs it.
Imports lanretix

''' <summary>
''' Each test runs the program from its start through the shared helpers. xUnit makes a new instance
''' for every test and calls Dispose after it, which closes the windows that test left open, so one
''' test's forms do not leak into the next test's waits.
''' </summary>
Public Class Jobs
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Zamknij()
    End Sub

    ''' <summary>
    ''' Reads the first cell of every grid row on the program's UI thread and joins them with commas
    ''' in grid order, so a check like "8,6,5,4,2,1" tests both which invoices are listed and their
    ''' order.
    ''' </summary>
    Private Shared Function Ids(f1 As Form1) As String
        Return Ui(f1, Function() String.Join(",", Siatka(f1).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value)))
    End Function

    ''' <summary>
    ''' Starts without the registry key, so the company dialog comes first. A wrong SQL password is
    ''' tried before the right one, and the program then runs against the second demo database.
    ''' </summary>
    <Fact> Public Sub Job01_ConnectAndChooseCompany()
        UsunKlucz()
        Uruchom()
        WybierzPodmiotZle()
        WybierzPodmiot(Beta, SqlHaslo)
        ' Potwierdz answers the message with its first button and returns its text, so the
        ' assertion checks the message that was actually shown.
        Assert.Contains("DEMO", Potwierdz("DEMO"))
        Zaloguj("Zieliński", "")
        Dim f1 = PoStarcie()
        ' The company list is a shared table on Form1 that the company dialog fills; the demo
        ' server must offer exactly two companies.
        Assert.Equal(2, Form1.podmioty.Rows.Count)
        Assert.Equal(Beta, f1.srv_db)
        Assert.Equal("Faktura wewnętrzna dla Subiekta GT - BETA Trade S.A. (demo)", Ui(f1, Function() f1.Text))
        ' Cancelling the dialog ends the program.
        Dim r = Dziecko("cancel", 60)
        ' Zakonczony is False when the child outlived its 60 seconds and was killed. The child's
        ' whole output is the failure message, so a failed run shows what it printed.
        Assert.True(r.Zakonczony AndAlso r.Wyjscie.Contains("READY") AndAlso Not r.Wyjscie.Contains("ALIVE"), r.Wyjscie)
    End Sub

    ' A wrong SQL password: the dialog says so and stays for another try.
    Private Shared Sub WybierzPodmiotZle()
        ' The dialog found here is the same one WybierzPodmiot waits for next: after the error it
        ' stays visible, so the second attempt types into it again.
        Dim k = Czekaj(Of konfiguracja)()
        Wpisz(k, "tx_serwer", Serwer, "tx_login", SqlLogin, "tx_haslo", "zle")
        Klik(Ctl(Of Button)(k, "bt_zaloguj"))
        Assert.StartsWith("Błąd ustawienia SQL Servera.", Potwierdz("SQL Servera"))
        ' After the refused login the save button stays disabled, so no company can be chosen
        ' without a working connection.
        Assert.False(Ui(k, Function() Ctl(Of Button)(k, "Zapisz_konfig").Enabled))
    End Sub

    ''' <summary>
    ''' Two logins on the first demo database: a wrong password, which the dialog must survive with
    ''' an emptied password box, then the right one.
    ''' </summary>
    <Fact> Public Sub Job02_Login()
        UsunKlucz()
        Uruchom()
        WybierzPodmiot(Alfa, SqlHaslo)
        Potwierdz("DEMO")
        Zaloguj("Nowak", "zle")
        ' The login dialog is visible both before and after the refusal, so Czekaj alone could
        ' return before the program has handled the wrong password. The pause lets the box be
        ' cleared before it is read.
        Thread.Sleep(1500)
        Dim l = Czekaj(Of login)()
        Assert.Equal("", Ui(l, Function() Ctl(Of TextBox)(l, "gt_pass").Text))
        Zaloguj("Nowak", "demo")
        Dim f1 = PoStarcie()
        Assert.True(f1.loginok)
        Assert.Equal("Nowak Anna", f1.gt_login)
        ' The form keeps the password as the user table stores it, not as typed, so the expected
        ' value is read from the database.
        Assert.Equal(CStr(Wartosc("select uz_Haslo from pd_uzytkownik where uz_Id=2")), f1.gt_pass)
        ' The fourth wrong password ends the program.
        Dim r = Dziecko("login4", 90)
        ' The child must end within 90 seconds by itself. Its markers must show the dialog still
        ' open at the third try and no fourth try at all.
        Assert.True(r.Zakonczony, r.Wyjscie)
        Assert.Contains("TRY 3 OPEN", r.Wyjscie)
        Assert.DoesNotContain("TRY 4", r.Wyjscie)
    End Sub

    ''' <summary>
    ''' Each reload here is checked straight after the change, without waiting. The test therefore
    ''' relies on the list being reloaded inside the change handlers that Invoke runs.
    ''' </summary>
    <Fact> Public Sub Job03_BrowseInvoices()
        Dim f1 = Start()
        Dim mag = Ctl(Of ComboBox)(f1, "mgx_combo")
        Assert.Equal("MAG - Magazyn główny", Ui(f1, Function() mag.Text))
        Assert.Equal("8,6,5,4,2,1", Ids(f1))
        Ui(f1, Sub() Ctl(Of DateTimePicker)(f1, "dt1").Value = New Date(Now.Year, 1, 16))
        Assert.Equal("8,6,5,4", Ids(f1))
        ' In this date range the second warehouse holds only invoice 7.
        Ui(f1, Sub() mag.SelectedIndex = 1)
        Assert.Equal("7", Ids(f1))
        Dim link = Ctl(Of LinkLabel)(f1, "Odswiez")
        ' OnLinkClicked is protected, so the refresh link's click is raised by reflection with its
        ' first link. Afterwards both the list and the chosen warehouse must be unchanged.
        Ui(f1, Sub() Fn(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0))))
        Assert.Equal("7", Ids(f1))
        Assert.Equal(1, Ui(f1, Function() mag.SelectedIndex))
        Ui(f1, Sub() mag.SelectedIndex = 0)
        ' F5 reaches the grid through its protected OnKeyDown. After it, the first warehouse's
        ' list is back, and the start date set earlier must survive the reload.
        Ui(f1, Sub() Fn(Siatka(f1), "OnKeyDown", New KeyEventArgs(Keys.F5)))
        Assert.Equal("8,6,5,4", Ids(f1))
        Assert.Equal(New Date(Now.Year, 1, 16), Ui(f1, Function() Ctl(Of DateTimePicker)(f1, "dt1").Value.Date))
    End Sub

    <Fact> Public Sub Job04_Print()
        Dim f1 = Start()
        ' A preview of the same invoice first, closed once its pages are made: the print after it must still
        ' reach the printer, and what the print saves is what the dialog offers next.
        Dim pv = Podglad(f1, 1).Okno
        Ui(pv, Sub() pv.Close())
        Czekaj(Function() Not Otwarta(Of PrintPreviewDialog)(), "preview closed")
        Zaznacz(f1, 1)
        ' The PDF folder is listed before printing, so only a file written afterwards can satisfy
        ' NowyPdf.
        Dim przed = Directory.GetFiles(PdfDir, "*.pdf")
        Klik(Ctl(Of Button)(f1, "druk_fakt"))
        Dim fv = Czekaj(Of Fvwnumer)()
        ' The rate is typed with a comma; the note and the dialog later hold it with a dot and
        ' four decimals ("4.4000").
        Wpisz(fv, "txtnr", "WNT 4/T", "txtkurs", "4,4000")
        Klik(Ctl(Of Button)(fv, "OK_Button"))
        ' The print dialog is found by its type name and by having an accept button, which is
        ' clicked as the user's OK.
        Dim pd = Czekaj(Function(f) f.AcceptButton IsNot Nothing AndAlso f.GetType.Name = "DialogForm", "print dialog")
        Klik(CType(pd.AcceptButton, Button))
        ' NowyPdf polls for up to 90 seconds for a new PDF whose text holds the document number,
        ' so this line also waits for the print to finish before the note is read.
        NowyPdf(przed, "RE-00017")
        Dim uwagi = CStr(Wartosc("select dok_Uwagi from dok__dokument where dok_Id=1"))
        Assert.StartsWith("Faktura wewnętrzna: WNT 4/T | Kurs: 4.4000 | Data: " & Now.Year & "-01-06 | Bank: Narodowy Bank Polski | ", uwagi)
        ' The prefix must appear exactly once in the note, however many times the number dialog
        ' was confirmed before.
        Assert.Single(Text.RegularExpressions.Regex.Matches(uwagi, "Faktura wewnętrzna:"))
        ' Next time the dialog offers what was saved.
        Klik(Ctl(Of Button)(f1, "druk_fakt"))
        fv = Czekaj(Of Fvwnumer)()
        Assert.Equal("WNT 4/T", Ui(fv, Function() Ctl(Of TextBox)(fv, "txtnr").Text))
        Assert.Equal("4.4000", Ui(fv, Function() Ctl(Of TextBox)(fv, "txtkurs").Text))
        Klik(Ctl(Of Button)(fv, "Cancel_Button"))
    End Sub

    ''' <summary>
    ''' Invoice 5 is long enough for more than one page. Podglad counts PrintPage calls until
    ''' EndPrint, so the number is the count of pages the preview rendered.
    ''' </summary>
    <Fact> Public Sub Job05_Preview()
        Dim strony = Podglad(Start(), 5).Strony
        Assert.True(strony >= 2, strony & " pages")
    End Sub

    ''' <summary>
    ''' The sheet is read from what the program writes to Console.Out: each written cell arrives as
    ''' a "cell: value" line, which the asserts below look up.
    ''' </summary>
    <Fact> Public Sub Job06_Excel()
        Dim f1 = Start()
        Zaznacz(f1, 4)
        Dim stare = Console.Out, zapis As New StringWriter
        ' The writer is synchronized because the program writes from its UI thread while this
        ' thread reads it in Czekaj. Out is restored in Finally, so a failure does not leave later
        ' tests writing into this buffer.
        Console.SetOut(TextWriter.Synchronized(zapis))
        Try
            Klik(Ctl(Of Button)(f1, "bt_excel"))
            Klik(Ctl(Of Button)(Czekaj(Of Fvwnumer)(), "OK_Button"))
            Czekaj(Function() zapis.ToString.Contains("Podpis osoby upoważnionej"), "sheet written")
        Finally
            Console.SetOut(stare)
        End Try
        ' Empty lines are dropped, so the fixed offsets used below count only lines that hold
        ' text.
        Dim arkusz = zapis.ToString.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim rok = Now.Year.ToString
        Dim h = Tabela("select dok_WartNetto, dok_WartVat, dok_WartBrutto from dok__dokument where dok_Id=4").Rows(0)
        Assert.Contains("B9: Faktura wewnętrzna z tytułu nabycia wewnątrzwspólnotowego: 4/" & rok, arkusz)
        Assert.Contains("B10: Dokument dostawcy: FT 118/" & rok.Substring(2), arkusz)
        Assert.Contains("C20: WERSJA DEMO *Makaron durum s* DEMO", arkusz)
        Assert.Contains("G20: Demo", arkusz)
        Assert.Contains("J24: Demo", arkusz)
        ' The VAT summary is found by its header line. The rate rows follow four lines apart, and
        ' the three lines after "Razem:" hold net, VAT and gross, which must equal the invoice
        ' header's totals.
        Dim i = Array.FindIndex(arkusz, Function(l) l.EndsWith(": według stawki VAT"))
        ' Only the part from the first colon is compared, so the cell address in front of it does
        ' not matter.
        Assert.Equal({": 23%", ": 5%", ": Razem:"}, {arkusz(i + 4), arkusz(i + 8), arkusz(i + 12)}.Select(Function(l) l.Substring(l.IndexOf(":"))))
        Assert.Equal({CDbl(h(0)), CDbl(h(1)), CDbl(h(2))}, {arkusz(i + 13), arkusz(i + 14), arkusz(i + 15)}.Select(Function(l) CDbl(l.Substring(l.IndexOf(": ") + 2))))
        Assert.Contains(arkusz, Function(l) l.Contains(": Razem brutto:"))
        ' The amount in words comes from the form's own Slownie applied to the gross total, so the
        ' sheet must use the same wording.
        Assert.Contains(arkusz, Function(l) l.EndsWith(": " & f1.Slownie(h(2), False, True, "PLN", "gr")))
        Assert.Contains(arkusz, Function(l) l.Contains(": UWAGI: Dokument wystawiono przy kursie 1 EUR = 4.2980 PLN z dnia: " & rok & "-01-16   Bank: Narodowy Bank Polski"))
        Assert.Contains(arkusz, Function(l) l.Contains("Wartość dokumentu oryginalnego w walucie: ") AndAlso l.Contains(" EUR         Tabela: 016/A/NBP/" & rok))
    End Sub

    ''' <summary>
    ''' Extra costs of 15,00 EUR go onto invoice 6, spread by value and converted at 4.2765. The
    ''' note, the lines, the header total and the list must all follow, and an amount over the
    ''' demo's limit must change nothing.
    ''' </summary>
    <Fact> Public Sub Job07_ExtraCosts()
        Dim f1 = Start()
        Zaznacz(f1, 6)
        Dim przed = CDbl(Wartosc("select dok_WartNetto from dok__dokument where dok_Id=6"))
        Koszty(f1, "15,00")
        ' The clicks that save do not wait, so the note is polled until it mentions the added
        ' costs.
        Czekaj(Function() CStr(Wartosc("select dok_Uwagi from dok__dokument where dok_Id=6")).Contains("doliczonych"), "costs saved")
        Assert.Equal("Wartość oryginalna dokumentu: 1 358,50 EUR,  wartość doliczonych kosztów dodatkowych: 15,00 EUR", Wartosc("select dok_Uwagi from dok__dokument where dok_Id=6"))
        ' By value: 3.58, 2.13, 4.24 and 5.06 make 15.01; the line with the least quantity gives back 0.01.
        Dim oczekiwane = {324D + 3.58D, 192.5D + 2.13D, 384D + 4.23D, 458D + 5.06D}.Select(Function(v) Math.Round(v * 4.2765D, 2, MidpointRounding.AwayFromZero)).ToArray
        ' The lines are taken in ob_Id order and matched one to one with the four expected values.
        Dim linie = Tabela("select ob_WartNetto from dok_pozycja where ob_DokHanId=6 order by ob_Id").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray
        Assert.Equal(oczekiwane, linie)
        Dim po = CDbl(Wartosc("select dok_WartNetto from dok__dokument where dok_Id=6"))
        ' The header's net must be the sum of the four rounded line values.
        Assert.Equal(oczekiwane.Sum, CDec(po))
        ' The list refreshes on its own, so this waits until the row of invoice 6 shows the new
        ' net in its sixth column.
        Czekaj(Function() Ui(f1, Function() Siatka(f1).Rows.Cast(Of DataGridViewRow).Any(Function(r) CInt(r.Cells(0).Value) = 6 AndAlso CDbl(r.Cells(5).Value) = po)), "list refreshed")
        ' The demo refuses more than 20.00.
        Zaznacz(f1, 6)
        Koszty(f1, "25,00")
        Assert.Contains("Koszty nie mogą być większe niż 20.00 EUR", Potwierdz("Wersja demonstracyjna"))
        ' The refused amount leaves the stored net as the first spread set it.
        Assert.Equal(po, CDbl(Wartosc("select dok_WartNetto from dok__dokument where dok_Id=6")))
    End Sub

    ' The extra-costs button, its information dialog (OK) and the cost dialog (amount, by value).
    Private Shared Sub Koszty(f1 As Form1, kwota As String)
        ' The form's button opens an information dialog first; only its OK leads to the cost
        ' dialog, whose currency must be the invoice's. The cost dialog has its own bt_przelicz,
        ' and Ctl finds it because it searches only that form.
        Klik(Ctl(Of Button)(f1, "bt_przelicz"))
        Klik(Ctl(Of Button)(Czekaj(Of info_sfera)(), "bt_ok"))
        Dim k = Czekaj(Of fm_koszty)()
        Assert.Equal("EUR", Ui(k, Function() Ctl(Of ComboBox)(k, "cb_waluta").Text))
        Wpisz(k, "tx_wartpsc", kwota)
        Klik(Ctl(Of Button)(k, "bt_przelicz"))
    End Sub

    ''' <summary>
    ''' Besides the saved values, the dialog's layout is checked. Only its direct controls are
    ''' looked at: each visible one must lie inside the client area, and neither the save nor the
    ''' cancel button may overlap another visible control.
    ''' </summary>
    <Fact> Public Sub Job08_Settings()
        Dim f1 = Start()
        Menu(f1, M(f1, "mnu_konfiguracja"))
        Dim k = Czekaj(Of konfiguracja)()
        ' Every control it shows lies inside it, and its buttons cover none of the others.
        Dim widoczne = Ui(k, Function() k.Controls.Cast(Of Control).Where(Function(c) c.Visible).ToList())
        Dim obszar = Ui(k, Function() k.ClientRectangle)
        Assert.All(widoczne, Sub(c) Assert.True(obszar.Contains(c.Bounds), c.Name))
        For Each b In {"Zapisz_konfig", "bt_anuluj"}
            Assert.DoesNotContain(widoczne, Function(c) c.Name <> b AndAlso c.Bounds.IntersectsWith(Ctl(Of Button)(k, b).Bounds))
        Next
        Wpisz(k, "tx_serwer", Serwer, "tx_login", SqlLogin, "tx_haslo", SqlHaslo)
        Ui(k, Sub()
                  Ctl(Of ComboBox)(k, "txlc").SelectedIndex = 1
                  Ctl(Of ComboBox)(k, "txlw").SelectedIndex = 1
              End Sub)
        Klik(Ctl(Of Button)(k, "Zapisz_konfig"))
        Czekaj(Function() Not Otwarta(Of konfiguracja)(), "dialog closed")
        ' Rejestr reads each value from the program's registry key, and both combo choices at
        ' index 1 must be stored as "T".
        Assert.Equal({Serwer, SqlLogin, "T", "T"}, {"srv_name", "srv_login", "sprzpdm", "sprzcen"}.Select(AddressOf Rejestr))
        Dim zapisane = Rejestr("srv_pass")
        ' The SQL password is not stored as typed, yet passdecode of the stored text must give it
        ' back.
        Assert.NotEqual(SqlHaslo, zapisane)
        Assert.Equal(SqlHaslo, New konfiguracja().passdecode(zapisane))
        Assert.True(Form1.sprzcen AndAlso Form1.sprzpdm)
        ' Both flags are shared and all tests run in one process, so they are switched off again.
        ' This keeps later tests, such as the invoice-data one, on the default branches.
        Form1.sprzcen = False : Form1.sprzpdm = False
    End Sub

    <Fact> Public Sub Job09_ChangeCompany()
        Dim f1 = Start(Alfa)
        Menu(f1, M(f1, "mnu_zmienpdm"))
        WybierzPodmiot(Beta, SqlHaslo)
        Potwierdz("DEMO")
        Zaloguj("Wójcik", "demo")
        PoStarcie()
        ' Changing the company keeps the same main form, so PoStarcie could already pass on the
        ' first company's list. This wait checks for the second database and a loaded list.
        Czekaj(Function() Ui(f1, Function() f1.srv_db = Beta AndAlso Siatka(f1).Rows.Count > 0), "BETA's list")
        Assert.EndsWith("BETA Trade S.A. (demo)", Ui(f1, Function() f1.Text))
        ' The second company's own two warehouses must replace the first company's in the combo.
        Assert.Equal({"MC - Magazyn centralny", "MP - Magazyn portowy"}, Ui(f1, Function() Ctl(Of ComboBox)(f1, "mgx_combo").Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray))
        ' The expected ids come straight from the second database: warehouse 1, VAT operation
        ' kinds 2 to 4, newest first, which is the order the grid must show.
        Dim bazy = String.Join(",", Tabela("select dok_Id from dok__dokument where dok_MagId=1 and dok_RodzajOperacjiVat between 2 and 4 order by dok_DataWyst desc", Beta).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Assert.Equal(bazy, Ids(f1))
        Assert.Equal("Wójcik Ewa", f1.gt_login)
    End Sub

    ''' <summary>
    ''' The about dialog must show the demo licence and the version constant from Form1. It is
    ''' closed with its OK and must then be disposed or hidden.
    ''' </summary>
    <Fact> Public Sub Job10_About()
        Dim f1 = Start()
        Menu(f1, M(f1, "mnu_oprg"))
        Dim a = Czekaj(Of fm_about)()
        Assert.Equal("Licencja: Wersja DEMO", Ui(a, Function() Ctl(Of Label)(a, "lb_licencja").Text))
        Assert.Equal("Wersja: " & Form1.Reg_Proj_Wersja, Ui(a, Function() Ctl(Of Label)(a, "lb_wersja").Text))
        Klik(Ctl(Of Button)(a, "bt_ok"))
        Czekaj(Function() a.IsDisposed OrElse Not a.Visible, "about closed")
    End Sub

    ' Mono 6.8 hands no document to an opener: Process.Start of the PDF fails with "Access denied" before any
    ' xdg-open runs (a limit of the platform). So: the manual lies beside the program, is a PDF about its
    ' screens, and the menu (in a child process, whose program file lies beside it) finds it and starts it.
    <Fact> Public Sub Job11_Manual()
        ' The manual must lie next to the program's assembly, and its text must name the three
        ' screens.
        Dim tekst = PdfTekst(Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "Instrukcja do Faktura wewnętrzna dla Subiekta GT.pdf"))
        Assert.All({"Konfiguracja", "Podgląd wydruku", "Generuj fakturę w Excel"}, Sub(t) Assert.Contains(t, tekst))
        Dim r = Dziecko("manual", 90)
        Assert.True(r.Zakonczony, r.Wyjscie)
        ' In the child, the menu's attempt to open the file fails with the platform's "Access
        ' denied", and the program shows that in its message. The child still reports RUNNING
        ' afterwards.
        Assert.Contains("MESSAGE Błąd uruchomienia opisu", r.Wyjscie)
        Assert.Contains("Access denied", r.Wyjscie)
        Assert.Contains("RUNNING", r.Wyjscie)
    End Sub

    <Fact> Public Sub Job12_StartFromSubiekt()
        Dim pola = {"2", "2", "Nowak Anna", New InsERT.Dodatki().Szyfruj("demo"), "0", Alfa, Serwer, SqlLogin, konfiguracja.passcode(SqlHaslo)}
        ' The fields are joined with Chr(254), and each character becomes two uppercase hex
        ' digits: "2" gives 32 and Chr(254) gives FE. The fixed suffix is appended after them.
        Dim arg = String.Concat(String.Join(Chr(254), pola).Select(Function(c) Asc(c).ToString("X2"))) & "TzG3"
        Dim r = Dziecko("arg", 90, arg)
        Assert.True(r.Zakonczony, r.Wyjscie)
        Assert.Contains("TITLE Faktura wewnętrzna dla Subiekta GT - ALFA Handel Sp. z o.o. (demo)", r.Wyjscie)
        Assert.Contains("MAG MAG-LDZ - Magazyn Łódź", r.Wyjscie)
        ' Carriage returns are removed first so that "IDS 7,3" followed by a line feed matches
        ' either line ending. The line feed also ensures no further id follows.
        Assert.Contains("IDS 7,3" & vbLf, r.Wyjscie.Replace(vbCr, ""))
        ' Started with this argument, the program must open the first database's list directly,
        ' without any dialog.
        Assert.Contains("DIALOGS 0", r.Wyjscie)
    End Sub

    <Fact> Public Sub Job13_Exit()
        ' This child must end by itself after reporting READY and must never reach ALIVE.
        Dim r = Dziecko("exit", 90)
        Assert.True(r.Zakonczony AndAlso r.Wyjscie.Contains("READY") AndAlso Not r.Wyjscie.Contains("ALIVE"), r.Wyjscie)
        ' Dane -> Wyjście closes the main window, which ends the program's Run.
        Dim f1 = Start()
        ' In this process, Dane → Wyjście closes the main window. The wait accepts either a
        ' disposed form or no Form1 left open.
        Menu(f1, M(f1, "mnu_exit"))
        Czekaj(Function() f1.IsDisposed OrElse Not Otwarta(Of Form1)(), "main window closed")
    End Sub
End Class
