' SQL side: the T-SQL the program sends, translated to SQLite and run there; result columns typed as
' SQL Server would type them.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Class Kolumna
    Public Nazwa As String, Typ As String, P As Integer, S As Integer, Max As Boolean
End Class

' One statement's answer: columns and rows (Kolumny Nothing when it returns none), rows affected (-1 none).
Class Wynik
    Public Kolumny As List(Of Kolumna)
    Public Wiersze As New List(Of Object())
    Public Liczba As Long = -1
End Class

Class Sesja
    Implements IDisposable
    Private ReadOnly db As SqliteConnection
    Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ' baza Nothing: server level (only sp_helpdb and SET LANGUAGE mean anything there).
    Sub New(baza As String)
        db = New SqliteConnection("Data Source=" & If(baza Is Nothing, ":memory:", PlikBazy(baza) & ";Mode=ReadWrite"))
        db.Open()
        db.CreateFunction("sql_left", Function(s As Object, n As Object) As Object
                                          If s Is Nothing OrElse TypeOf s Is DBNull OrElse n Is Nothing OrElse TypeOf n Is DBNull Then Return DBNull.Value
                                          Dim t = Tekst(s)
                                          Return t.Substring(0, CInt(Math.Max(0, Math.Min(t.Length, CLng(n)))))
                                      End Function)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ' Runs a batch (or the @stmt of sp_executesql): one Wynik per statement. Returns the error
    ' (number, message) that stopped it, or Nothing.
    Function Wykonaj(sql As String, par As List(Of SqliteParameter), wyniki As List(Of Wynik)) As (Integer, String)?
        Try
            For Each polecenie In Podziel(Rozbij(sql))
                Instrukcja(polecenie, par, wyniki)
            Next
            Return Nothing
        Catch ex As SqliteException
            Dim m = ex.Message
            Dim t = Regex.Match(m, "no such table: ([^']+)")
            If t.Success Then Return (208, "Invalid object name '" & t.Groups(1).Value & "'.")
            t = Regex.Match(m, "no such column: ([^']+)")
            If t.Success Then Return (207, "Invalid column name '" & t.Groups(1).Value & "'.")
            t = Regex.Match(m, "near ""([^""]*)"": syntax error")
            If t.Success Then Return (102, "Incorrect syntax near '" & t.Groups(1).Value & "'.")
            Return (50000, m)
        Catch ex As Exception
            Return (50000, ex.Message)
        End Try
    End Function

    Sub Instrukcja(t As List(Of String), par As List(Of SqliteParameter), wyniki As List(Of Wynik))
        Dim tekst = Regex.Replace(String.Concat(t).Trim(), "\s+", " ")
        If Regex.IsMatch(tekst, "^SET LANGUAGE\b", RegexOptions.IgnoreCase) Then
            wyniki.Add(New Wynik)
        ElseIf Regex.IsMatch(tekst, "^(EXEC(UTE)? )?((master\.)?dbo\.)?sp_helpdb$", RegexOptions.IgnoreCase) Then
            wyniki.Add(HelpDb())
        ElseIf Regex.IsMatch(tekst, "^IF EXISTS ?\(", RegexOptions.IgnoreCase) Then
            ' IF EXISTS (select ...) statement [ELSE statement]: evaluate the condition, run one branch.
            Dim p = t.IndexOf("(")
            Dim z = Domkniecie(t, p)
            Dim tak = t.GetRange(z + 1, t.Count - z - 1)
            Dim nie As New List(Of String)
            Dim g = 0
            For i = 0 To tak.Count - 1
                If tak(i) = "(" Then g += 1
                If tak(i) = ")" Then g -= 1
                If g = 0 AndAlso tak(i).Equals("else", StringComparison.OrdinalIgnoreCase) Then
                    nie = tak.GetRange(i + 1, tak.Count - i - 1)
                    tak = tak.GetRange(0, i)
                    Exit For
                End If
            Next
            Dim warunek = Zapytanie("SELECT EXISTS (" & Przeloz(t.GetRange(p + 1, z - p - 1)) & ")", par)
            Dim galaz = If(CLng(warunek.Wiersze(0)(0)) <> 0, tak, nie)
            If String.Concat(galaz).Trim() <> "" Then Instrukcja(galaz, par, wyniki)
        Else
            wyniki.Add(Zapytanie(Przeloz(t), par))
        End If
    End Sub

    ' Runs one SQLite statement, reads all rows, then gives each column its SQL Server type.
    Function Zapytanie(sql As String, par As List(Of SqliteParameter)) As Wynik
        Dim w As New Wynik
        Using k = db.CreateCommand()
            k.CommandText = sql
            For Each p In par
                If Regex.IsMatch(sql, Regex.Escape(p.ParameterName) & "\b", RegexOptions.IgnoreCase) Then k.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
            Next
            Using r = k.ExecuteReader()
                If r.FieldCount = 0 Then
                    w.Liczba = Math.Max(r.RecordsAffected, 0)
                    Return w
                End If
                w.Kolumny = New List(Of Kolumna)
                For i = 0 To r.FieldCount - 1
                    Dim dekl As String = Nothing
                    Try
                        dekl = r.GetDataTypeName(i)
                    Catch
                    End Try
                    w.Kolumny.Add(New Kolumna With {.Nazwa = r.GetName(i), .Typ = dekl})
                Next
                While r.Read()
                    Dim wiersz(r.FieldCount - 1) As Object
                    r.GetValues(wiersz)
                    w.Wiersze.Add(wiersz)
                End While
            End Using
        End Using
        For i = 0 To w.Kolumny.Count - 1
            Dim nr = i
            Ustal(w.Kolumny(i), w.Wiersze.Select(Function(x) x(nr)).ToList())
        Next
        w.Liczba = w.Wiersze.Count
        Return w
    End Function

    ' The column type: from the declared type when SQLite knows it and the values fit it, else from the
    ' values (all integers: int or bigint, any real: float, all 'YYYY-MM-DD HH:MM:SS': datetime, other text
    ' or all NULL: nvarchar).
    Shared Sub Ustal(k As Kolumna, v As List(Of Object))
        Dim d = If(k.Typ, "")
        k.Typ = ""
        If d <> "INTEGER" AndAlso d <> "REAL" AndAlso d <> "TEXT" AndAlso d <> "BLOB" Then
            d = d.ToLowerInvariant()
            Dim m = Regex.Match(d, "^decimal_(\d+)_(\d+)_real$")
            If m.Success Then
                k.Typ = "decimal" : k.P = Math.Min(38, CInt(m.Groups(1).Value)) : k.S = Math.Min(k.P, CInt(m.Groups(2).Value))
            Else
                Select Case d
                    Case "int", "integer" : k.Typ = "int"
                    Case "bigint", "smallint", "tinyint", "bit", "float", "datetime" : k.Typ = d
                    Case "real", "double" : k.Typ = "float"
                    Case "smalldatetime", "date", "datetime2" : k.Typ = "datetime"
                    Case "money_real", "smallmoney_real", "money", "smallmoney" : k.Typ = "money"
                    Case "varchar", "nvarchar", "char", "nchar", "text", "ntext", "sysname" : k.Typ = "nvarchar"
                End Select
            End If
        End If
        If k.Typ <> "" AndAlso Not v.All(Function(x) Pasuje(k.Typ, x)) Then k.Typ = ""
        If k.Typ = "" Then
            Dim wartosci = v.Where(Function(x) Not TypeOf x Is DBNull).ToList()
            If wartosci.Count > 0 AndAlso wartosci.All(Function(x) TypeOf x Is String AndAlso Regex.IsMatch(CStr(x), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$")) Then
                k.Typ = "datetime"
            ElseIf wartosci.Count = 0 OrElse wartosci.Any(Function(x) Not (TypeOf x Is Long OrElse TypeOf x Is Double)) Then
                k.Typ = "nvarchar"
            ElseIf wartosci.Any(Function(x) TypeOf x Is Double) Then
                k.Typ = "float"
            Else
                k.Typ = If(wartosci.All(Function(x) Pasuje("int", x)), "int", "bigint")
            End If
        End If
        If k.Typ = "nvarchar" Then k.Max = v.Any(Function(x) Not TypeOf x Is DBNull AndAlso Tekst(x).Length > 4000)
    End Sub

    Shared Function Pasuje(typ As String, x As Object) As Boolean
        If TypeOf x Is DBNull Then Return True
        Select Case typ
            Case "int" : Return TypeOf x Is Long AndAlso CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue
            Case "smallint" : Return TypeOf x Is Long AndAlso CLng(x) >= Short.MinValue AndAlso CLng(x) <= Short.MaxValue
            Case "tinyint" : Return TypeOf x Is Long AndAlso CLng(x) >= 0 AndAlso CLng(x) <= 255
            Case "bigint", "bit" : Return TypeOf x Is Long
            Case "float" : Return TypeOf x Is Long OrElse TypeOf x Is Double
            Case "money", "decimal" : Return (TypeOf x Is Long OrElse TypeOf x Is Double) AndAlso Math.Abs(CDbl(x)) < 900000000000000.0
            Case "datetime"
                Dim t As DateTime
                Return TypeOf x Is String AndAlso DateTime.TryParse(CStr(x), Inv, DateTimeStyles.None, t) AndAlso t.Year >= 1753
            Case Else : Return Not TypeOf x Is Byte()
        End Select
    End Function

    Shared Function Data(x As Object) As DateTime
        Return DateTime.Parse(CStr(x), Inv)
    End Function

    Shared Function DataTekst(t As DateTime) As String
        Return t.ToString("yyyy-MM-dd HH:mm:ss", Inv)
    End Function

    Shared Function Tekst(x As Object) As String
        If TypeOf x Is Double Then Return CDbl(x).ToString("R", Inv)
        If TypeOf x Is Byte() Then Return Convert.ToHexString(CType(x, Byte()))
        Return Convert.ToString(x, Inv)
    End Function

    ' sp_helpdb: one row per company database.
    Shared Function HelpDb() As Wynik
        Dim w As New Wynik With {.Kolumny = New List(Of Kolumna)}
        For Each n In {"name", "db_size", "owner", "dbid", "created", "status", "compatibility_level"}
            w.Kolumny.Add(New Kolumna With {.Nazwa = n, .Typ = If(n = "dbid", "smallint", If(n = "compatibility_level", "tinyint", "nvarchar"))})
        Next
        Dim lista = Bazy()
        For i = 0 To lista.Count - 1
            If Not Przygotuj(lista(i)) Then Continue For
            Dim f As New FileInfo(PlikBazy(lista(i)))
            w.Wiersze.Add({lista(i), (f.Length / 1048576.0).ToString("0.00", Inv).PadLeft(10) & " MB", "sa", CLng(5 + i),
                           f.CreationTime.ToString("MMM d yyyy", Inv),
                           "Status=ONLINE, Updateability=READ_WRITE, UserAccess=MULTI_USER, Recovery=SIMPLE, Version=706, Collation=Polish_CI_AS, SQLSortOrder=0", 110L})
        Next
        w.Liczba = w.Wiersze.Count
        Return w
    End Function

    ' ---- T-SQL text ----

    ' Tokens: whitespace and comments (as " "), string literals (N prefix dropped), [names] and "names",
    ' words (with @ and #), numbers, ::, two-character operators, other single characters.
    Shared Function Rozbij(s As String) As List(Of String)
        Dim t As New List(Of String)
        Dim i = 0, n = s.Length
        While i < n
            Dim c = s(i), j = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < n AndAlso Char.IsWhiteSpace(s(j))
                    j += 1
                End While
                t.Add(" ")
            ElseIf c = "-"c AndAlso j < n AndAlso s(j) = "-"c Then
                While j < n AndAlso s(j) <> vbLf
                    j += 1
                End While
                t.Add(" ")
            ElseIf c = "/"c AndAlso j < n AndAlso s(j) = "*"c Then
                j = s.IndexOf("*/", j + 1)
                j = If(j < 0, n, j + 2)
                t.Add(" ")
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < n AndAlso s(j) = "'"c) Then
                If c <> "'"c Then i += 1 : j += 1
                Do
                    While j < n AndAlso s(j) <> "'"c
                        j += 1
                    End While
                    j = Math.Min(n, j + 1)
                    If j < n AndAlso s(j) = "'"c Then j += 1 Else Exit Do
                Loop
                t.Add(s.Substring(i, j - i))
            ElseIf c = "["c OrElse c = """"c Then
                j = s.IndexOf(If(c = "["c, "]"c, """"c), j)
                j = If(j < 0, n, j + 1)
                t.Add(s.Substring(i, j - i))
            ElseIf Char.IsDigit(c) Then
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c)
                    j += 1
                End While
                t.Add(s.Substring(i, j - i))
            ElseIf Char.IsLetterOrDigit(c) OrElse "_@#$".Contains(c) Then
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_@#$".Contains(s(j)))
                    j += 1
                End While
                t.Add(s.Substring(i, j - i))
            ElseIf j < n AndAlso {"::", "<=", ">=", "<>", "!=", "||"}.Contains(s.Substring(i, 2)) Then
                j += 1
                t.Add(s.Substring(i, 2))
            Else
                t.Add(c)
            End If
            i = j
        End While
        Return t
    End Function

    ' Statements of a batch, split at ';'.
    Shared Function Podziel(t As List(Of String)) As List(Of List(Of String))
        Dim l As New List(Of List(Of String)) From {New List(Of String)}
        For Each x In t
            If x = ";" Then l.Add(New List(Of String)) Else l(l.Count - 1).Add(x)
        Next
        Return l.Where(Function(x) String.Concat(x).Trim() <> "").ToList()
    End Function

    Shared Function Pusty(x As String) As Boolean
        Return x = "" OrElse x = " "
    End Function
    Shared Function Nast(t As List(Of String), i As Integer) As Integer
        For j = i + 1 To t.Count - 1
            If Not Pusty(t(j)) Then Return j
        Next
        Return -1
    End Function
    Shared Function Poprz(t As List(Of String), i As Integer) As Integer
        For j = i - 1 To 0 Step -1
            If Not Pusty(t(j)) Then Return j
        Next
        Return -1
    End Function
    ' Index of the ')' closing the '(' at i.
    Shared Function Domkniecie(t As List(Of String), i As Integer) As Integer
        Dim g = 0
        For j = i To t.Count - 1
            If t(j) = "(" Then g += 1
            If t(j) = ")" Then g -= 1
            If g = 0 Then Return j
        Next
        Throw New Exception("Incorrect syntax: missing ')'.")
    End Function

    ' T-SQL to SQLite: dbo. prefix, ::fn_listextendedproperty(...), ISNULL, LEFT(, CONVERT(type, x),
    ' + next to a string literal, month/day/year date literals.
    Shared Function Przeloz(zrodlo As List(Of String)) As String
        Dim t = New List(Of String)(zrodlo)
        For i = 0 To t.Count - 1
            Dim x = t(i), xl = x.ToLowerInvariant()
            Dim n = Nast(t, i)
            Dim nx = If(n >= 0, t(n), "")
            If xl = "dbo" AndAlso nx = "." Then
                t(i) = "" : t(n) = ""
            ElseIf x = "::" Then
                t(i) = ""
                Dim p = Nast(t, n)
                If nx.ToLowerInvariant() = "fn_listextendedproperty" AndAlso p >= 0 AndAlso t(p) = "(" Then
                    Dim z = Domkniecie(t, p)
                    For j = p To z
                        t(j) = ""
                    Next
                End If
            ElseIf nx = "(" AndAlso xl = "isnull" Then
                t(i) = "ifnull"
            ElseIf nx = "(" AndAlso xl = "left" Then
                t(i) = "sql_left"
            ElseIf nx = "(" AndAlso xl = "convert" Then
                Dim typ = Nast(t, n)
                Dim przec = Nast(t, typ)
                If przec >= 0 AndAlso t(przec) = "(" Then przec = Nast(t, Domkniecie(t, przec))
                If typ >= 0 AndAlso przec >= 0 AndAlso t(przec) = "," Then
                    Dim cel = "TEXT"
                    Select Case t(typ).ToLowerInvariant()
                        Case "int", "bigint", "smallint", "tinyint", "bit" : cel = "INTEGER"
                        Case "money", "smallmoney", "float", "real", "decimal", "numeric" : cel = "REAL"
                    End Select
                    t(i) = "CAST"
                    t(Domkniecie(t, n)) = " AS " & cel & ")"
                    For j = typ To przec
                        t(j) = ""
                    Next
                End If
            ElseIf x = "+" Then
                Dim p = Poprz(t, i)
                If (p >= 0 AndAlso t(p).StartsWith("'")) OrElse nx.StartsWith("'") Then t(i) = "||"
            ElseIf x.StartsWith("'") Then
                Dim m = Regex.Match(x, "^'(\d{1,2})/(\d{1,2})/(\d{4})'$")
                If m.Success Then t(i) = String.Format("'{0}-{1:00}-{2:00} 00:00:00'", m.Groups(3).Value, CInt(m.Groups(1).Value), CInt(m.Groups(2).Value))
            End If
        Next
        Return String.Concat(t)
    End Function
End Class
