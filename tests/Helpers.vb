' Shared helpers: start the program through its application class, answer its dialogs the way a
' user would (through Application.OpenForms, on the dialog's own thread), reach private members.
Imports Microsoft.Win32
Imports lanretix

Public Module H
    ' Set by tests/run: the server as the user types it ("127.0.0.1,port") and cups-pdf's output folder.
    Public ReadOnly Serwer As String = Environment.GetEnvironmentVariable("LANRETIX_SQL")
    Public ReadOnly PdfDir As String = Environment.GetEnvironmentVariable("LANRETIX_PDF")
    Public Const SqlLogin = "sa", SqlHaslo = "demo", Alfa = "DEMO_ALFA", Beta = "DEMO_BETA"
    Public Const Flags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
    Private stare As New HashSet(Of Form)
    Private watek As Thread
    Public BladAplikacji As Exception
    ' In the child process (Driver) what escapes the program's Run is left unhandled, as in the program itself.
    Public WDziecku As Boolean

    ' ---- reflection ----
    Public Function M(o As Object, name As String) As Object
        Dim t As Type = If(TypeOf o Is Type, o, o.GetType)
        Dim tgt = If(TypeOf o Is Type, Nothing, o)
        Do While t IsNot Nothing
            Dim p = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(tgt)
            Dim f = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(tgt)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Function
    Public Function Fn(o As Object, name As String, ParamArray a As Object()) As Object
        Dim t As Type = If(TypeOf o Is Type, o, o.GetType)
        Dim mi = t.GetMethods(Flags).First(Function(x) x.Name = name AndAlso x.GetParameters.Length = a.Length)
        Try
            Return mi.Invoke(If(TypeOf o Is Type, Nothing, o), a)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw() : Throw
        End Try
    End Function

    ' ---- the program ----
    ' Starts the program as Windows does: a new instance of its application class, Run on a UI thread.
    Public Sub Uruchom(ParamArray args As String())
        stare = New HashSet(Of Form)(Formy())
        Dim typ = GetType(Form1).Assembly.GetType("lanretix.My.MyApplication")
        watek = New Thread(Sub()
                               Try
                                   Fn(Activator.CreateInstance(typ, True), "Run", New Object() {args})
                               Catch ex As Exception When Not WDziecku
                                   BladAplikacji = ex
                                   Console.Error.WriteLine("program: " & ex.ToString)
                               End Try
                           End Sub)
        watek.SetApartmentState(ApartmentState.STA)
        watek.IsBackground = True
        watek.Start()
    End Sub

    ' First start: no registry key, company picked in the dialog, operator logged in, list loaded.
    Public Function Start(Optional baza As String = Alfa, Optional uzytkownik As String = "Kowalski", Optional haslo As String = "") As Form1
        UsunKlucz()
        Uruchom()
        WybierzPodmiot(baza, SqlHaslo)
        Potwierdz("DEMO")
        Zaloguj(uzytkownik, haslo)
        Return PoStarcie()
    End Function

    ' Waits until the login dialog is gone and Form1's Shown handler (the last list load) has returned.
    Public Function PoStarcie() As Form1
        Dim f1 = Glowne()
        Czekaj(Function() Not Otwarta(Of login)(), "login closed")
        Czekaj(Function() Ui(f1, Function() f1.loaded AndAlso Siatka(f1).Rows.Count > 0), "invoice list")
        Return f1
    End Function

    ' The company dialog: type server, login, password, Zaloguj, pick the company by its database, OK.
    Public Sub WybierzPodmiot(baza As String, haslo As String)
        Dim k = Czekaj(Of konfiguracja)()
        Wpisz(k, "tx_serwer", Serwer, "tx_login", SqlLogin, "tx_haslo", haslo)
        Klik(Ctl(Of Button)(k, "bt_zaloguj"))
        Dim g = Ctl(Of DataGridView)(k, "pdm")
        Czekaj(Function() Ui(k, Function() g.Rows.Count > 1), "companies listed")
        Ui(k, Sub()
                  Dim i = Enumerable.Range(0, Form1.podmioty.Rows.Count).First(Function(r) Form1.podmioty.Rows(r)(0).ToString = baza)
                  g.CurrentCell = g.Rows(i).Cells(1)
              End Sub)
        Klik(Ctl(Of Button)(k, "Zapisz_konfig"))
    End Sub

    Public Sub Zaloguj(uzytkownik As String, haslo As String)
        Dim l = Czekaj(Of login)()
        Dim c = Ctl(Of ComboBox)(l, "gt_login")
        Ui(l, Sub() c.SelectedIndex = Enumerable.Range(0, c.Items.Count).First(Function(i) c.Items(i).ToString.StartsWith(uzytkownik)))
        Wpisz(l, "gt_pass", haslo)
        Klik(Ctl(Of Button)(l, "bt_ok"))
    End Sub

    Public Function Glowne() As Form1
        Return Czekaj(Of Form1)()
    End Function
    Public Function Siatka(f1 As Form1) As DataGridView
        Return M(f1, "dane")
    End Function

    ' Picks the invoice with dok_id id in the list.
    Public Sub Zaznacz(f1 As Form1, id As Integer)
        Ui(f1, Sub()
                   Dim g = Siatka(f1)
                   Dim r = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells(0).Value) = id)
                   g.CurrentCell = r.Cells(1)
               End Sub)
    End Sub

    ' Dane → Podgląd wydruku on invoice id, OK in the number dialog; waits until the preview has made its pages.
    Public Function Podglad(f1 As Form1, id As Integer) As (Okno As PrintPreviewDialog, Strony As Integer)
        Zaznacz(f1, id)
        Dim doc As Printing.PrintDocument = M(f1, "ThePrintDocument")
        Dim strony = 0, koniec = False
        Ui(f1, Sub()
                   AddHandler doc.PrintPage, Sub(s, e) strony += 1
                   AddHandler doc.EndPrint, Sub(s, e) koniec = True
               End Sub)
        Menu(f1, M(f1, "mnu_preview"))
        Klik(Ctl(Of Button)(Czekaj(Of Fvwnumer)(), "OK_Button"))
        Dim okno = Czekaj(Of PrintPreviewDialog)()
        Czekaj(Function() koniec, "pages rendered")
        Return (okno, strony)
    End Function

    ' Closes what this test left open (never the company or login dialog: their Cancel ends the process).
    Public Sub Zamknij()
        Dim sw = Stopwatch.StartNew
        Do While sw.Elapsed.TotalSeconds < 15
            Dim otwarte = Formy().Where(Function(f) Not stare.Contains(f) AndAlso Not f.IsDisposed).ToList
            If otwarte.Count = 0 Then Exit Do
            Dim o = otwarte.Last
            If TypeOf o Is konfiguracja OrElse TypeOf o Is login Then Exit Do
            Try : o.BeginInvoke(Sub() o.Close()) : Catch : End Try
            Thread.Sleep(300)
        Loop
        If watek IsNot Nothing Then watek.Join(5000)
        For Each f In Formy() : stare.Add(f) : Next
    End Sub

    ' ---- forms and dialogs ----
    Public Function Formy() As List(Of Form)
        For i = 1 To 20
            Try
                Return Application.OpenForms.Cast(Of Form).ToList
            Catch
                Thread.Sleep(10)
            End Try
        Next
        Return New List(Of Form)
    End Function
    Public Function Czekaj(warunek As Func(Of Boolean), co As String, Optional sek As Integer = 30) As Boolean
        Dim sw = Stopwatch.StartNew
        Do Until warunek()
            If sw.Elapsed.TotalSeconds > sek Then Throw New TimeoutException("waiting for " & co & "; open: " &
                String.Join(", ", Formy().Where(Function(f) Not stare.Contains(f)).Select(Function(f) f.GetType.Name & " '" & f.Text & "'" & If(f.Visible, "", " hidden") & If(f.GetType.Name = "MessageBoxForm", ": " & Komunikat(f), ""))))
            Thread.Sleep(100)
        Loop
        Return True
    End Function
    Public Function Czekaj(warunek As Func(Of Form, Boolean), co As String, Optional sek As Integer = 30) As Form
        Dim wynik As Form = Nothing
        Czekaj(Function()
                   wynik = Formy().LastOrDefault(Function(f) Not stare.Contains(f) AndAlso Not f.IsDisposed AndAlso f.Visible AndAlso warunek(f))
                   Return wynik IsNot Nothing
               End Function, co, sek)
        Return wynik
    End Function
    Public Function Czekaj(Of T As Form)(Optional sek As Integer = 30) As T
        Return Czekaj(Function(f) TypeOf f Is T, GetType(T).Name, sek)
    End Function
    Public Function Otwarta(Of T As Form)() As Boolean
        Return Formy().Any(Function(f) Not stare.Contains(f) AndAlso Not f.IsDisposed AndAlso f.Visible AndAlso TypeOf f Is T)
    End Function

    ' A MsgBox (Mono's MessageBoxForm): waits for one whose text holds tekst, clicks its first button, returns the text.
    Public Function Potwierdz(tekst As String, Optional sek As Integer = 30) As String
        Dim mb = Czekaj(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso Komunikat(f).Contains(tekst), "message '" & tekst & "'", sek)
        Dim t = Komunikat(mb)
        Klik(CType(M(mb, "buttons"), Button())(0))
        Czekaj(Function() Not mb.Visible OrElse mb.IsDisposed, "message closed")
        Return t
    End Function
    Public Function Komunikat(f As Form) As String
        Return If(CStr(M(f, "msgbox_text")), "")
    End Function

    ' A control of a form by its name.
    Public Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function
    ' Types into text boxes: pairs of control name, text.
    Public Sub Wpisz(f As Form, ParamArray pary As String())
        Ui(f, Sub()
                  For i = 0 To pary.Length - 1 Step 2
                      Dim c = Ctl(Of Control)(f, pary(i))
                      c.Focus() : c.Text = pary(i + 1)
                  Next
              End Sub)
    End Sub

    ' Runs on the control's UI thread and waits for it.
    Public Sub Ui(c As Control, a As Action)
        c.Invoke(a)
    End Sub
    Public Function Ui(Of T)(c As Control, fn As Func(Of T)) As T
        Return CType(c.Invoke(fn), T)
    End Function
    ' A click as the user makes it: it does not wait, the click may open a modal dialog.
    Public Sub Klik(b As Button)
        b.BeginInvoke(Sub() b.PerformClick())
    End Sub
    Public Sub Menu(f As Form, item As ToolStripMenuItem)
        f.BeginInvoke(Sub() item.PerformClick())
    End Sub

    ' ---- registry, database, files ----
    Public Sub UsunKlucz()
        Using k = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            If k.OpenSubKey("RALSAZA") IsNot Nothing Then k.DeleteSubKeyTree("RALSAZA")
        End Using
    End Sub
    Public Function Rejestr(nazwa As String) As String
        Using k = Registry.CurrentUser.OpenSubKey("SOFTWARE\RALSAZA\SGTW")
            Return If(k?.GetValue(nazwa), "").ToString
        End Using
    End Function
    Public Function Polacz(Optional baza As String = Alfa) As SqlConnection
        Dim c As New SqlConnection("server=" & Serwer & ";uid=" & SqlLogin & ";pwd=" & SqlHaslo & ";database=" & baza)
        c.Open()
        Return c
    End Function
    Public Function Tabela(sql As String, Optional baza As String = Alfa) As DataTable
        Dim t As New DataTable
        Using c = Polacz(baza), a As New SqlDataAdapter(sql, c)
            a.Fill(t)
        End Using
        Return t
    End Function
    Public Function Wartosc(sql As String, Optional baza As String = Alfa) As Object
        Return Tabela(sql, baza).Rows(0)(0)
    End Function

    ' The text of a PDF (poppler's pdftotext).
    Public Function PdfTekst(plik As String) As String
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & plik & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim tekst = p.StandardOutput.ReadToEnd
        p.WaitForExit()
        Return tekst
    End Function
    ' The text of a PDF that cups-pdf wrote after przed was taken and that holds znak.
    Public Function NowyPdf(przed As String(), znak As String) As String
        Dim tekst As String = ""
        Czekaj(Function()
                   For Each plik In Directory.GetFiles(PdfDir, "*.pdf").Except(przed)
                       tekst = PdfTekst(plik)
                       If tekst.Contains(znak) Then Return True
                   Next
                   Thread.Sleep(400)
                   Return False
               End Function, "a PDF with " & znak, 90)
        Return tekst
    End Function

    ' Runs this test assembly as a child process (Driver picks the scenario from LANRETIX_SCENARIO).
    Public Function Dziecko(scenariusz As String, sek As Integer, ParamArray args As String()) As (Zakonczony As Boolean, Kod As Integer, Wyjscie As String)
        Dim psi As New ProcessStartInfo("mono", """" & GetType(H).Assembly.Location & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("LANRETIX_SCENARIO") = scenariusz
        Dim p = Process.Start(psi)
        Dim err = p.StandardError.ReadToEndAsync()
        Dim out = p.StandardOutput.ReadToEndAsync()
        Dim koniec = p.WaitForExit(sek * 1000)
        If Not koniec Then p.Kill() : p.WaitForExit()
        Return (koniec, p.ExitCode, out.Result & err.Result)
    End Function
End Module
