' The test assembly as a program: drives the jobs that end the process (VB End), in a child process.
' The scenario comes from LANRETIX_SCENARIO; what happened is printed for the parent test.
Imports System.Text
Imports lanretix

Public Module Driver
    Public Function Main(args As String()) As Integer
        ' An encoder without a byte order mark keeps a BOM from appearing ahead of the first line
        ' the parent test reads.
        Console.OutputEncoding = New UTF8Encoding(False)
        WDziecku = True
        Dim kod = Scenariusz(args)
        ' Flushing first matters because Environment.Exit ends the process at once, even with
        ' foreground UI threads still running, so unflushed output would be lost; the Return after
        ' it is never reached.
        Console.Out.Flush()
        Environment.Exit(kod)
        Return kod
    End Function

    Private Function Scenariusz(args As String()) As Integer
        Try
            ' Exit codes seen by the parent: 0 for manual and arg, 2 for an unknown scenario, 3
            ' when the process outlived the 20-second wait, 4 on any exception.
            Select Case Environment.GetEnvironmentVariable("LANRETIX_SCENARIO")
                Case "exit"       ' job 13: the Wyjście button
                    Dim f1 = Start()
                    Console.WriteLine("READY")
                    Klik(Ctl(Of Button)(f1, "bt_end"))
                Case "login4"     ' job 2: the fourth wrong password
                    UsunKlucz() : Uruchom()
                    WybierzPodmiot(Alfa, SqlHaslo) : Potwierdz("DEMO")
                    For i = 1 To 4
                        Zaloguj("Nowak", "zle" & i)
                        ' The 1.5-second pause gives each rejected attempt time to settle, so the
                        ' following line tells whether the login form was still open after that
                        ' try.
                        Thread.Sleep(1500)
                        Console.WriteLine("TRY " & i & If(Otwarta(Of login)(), " OPEN", " CLOSED"))
                    Next
                Case "cancel"     ' job 1: the company dialog cancelled
                    UsunKlucz() : Uruchom()
                    Dim k = Czekaj(Of konfiguracja)()
                    Console.WriteLine("READY")
                    Klik(Ctl(Of Button)(k, "bt_anuluj"))
                Case "manual"     ' job 11: Pomoc -> Instrukcja obsługi; Mono's Process.Start fails, the program says so
                    Dim f1 = Start()
                    Menu(f1, M(f1, "InstrukcjaObsługiToolStripMenuItem"))
                    Console.WriteLine("MESSAGE " & Potwierdz("opisu").Replace(vbLf, " "))
                    Console.WriteLine(If(Ui(f1, Function() f1.Visible), "RUNNING", "GONE"))
                    Return 0
                Case "arg"        ' job 12: started from Subiekt with the session argument
                    Dim dialogi = 0
                    UsunKlucz() : Uruchom(args)
                    ' The background thread keeps neither the process nor Environment.Exit
                    ' waiting; it adds one for every 100 ms poll that finds either dialog open, so
                    ' a dialog shown for about 300 ms adds about 3.
                    Dim tlo As New Thread(Sub()
                                              Do : If Otwarta(Of konfiguracja)() OrElse Otwarta(Of login)() Then dialogi += 1
                                                  Thread.Sleep(100) : Loop
                                          End Sub) With {.IsBackground = True}
                    tlo.Start()
                    Potwierdz("DEMO")
                    Dim f1 = Glowne()
                    Czekaj(Function() Ui(f1, Function() f1.loaded AndAlso Siatka(f1).Rows.Count > 0), "invoice list")
                    Ui(f1, Sub()
                               Console.WriteLine("TITLE " & f1.Text)
                               Console.WriteLine("MAG " & Ctl(Of ComboBox)(f1, "mgx_combo").Text)
                               ' The first cell of every grid row, joined with commas.
                               Console.WriteLine("IDS " & String.Join(",", Siatka(f1).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value)))
                               Console.WriteLine("LOGIN " & f1.gt_login)
                           End Sub)
                    Console.WriteLine("DIALOGS " & dialogi)
                    Return 0
                Case Else
                    Console.WriteLine("LANRETIX_SCENARIO: exit, login4, cancel, manual or arg")
                    Return 2
            End Select
            ' exit, login4 and cancel fall through to here because they expect the program itself
            ' to end the process; if it is still running after 20 seconds, ALIVE is printed and 3
            ' returned.
            Thread.Sleep(20000)
            Console.WriteLine("ALIVE")
            Return 3
        Catch ex As Exception
            Console.WriteLine("ERROR " & ex.ToString)
            Return 4
        End Try
    End Function
End Module
