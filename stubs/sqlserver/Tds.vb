' TDS side: packets, PRELOGIN, LOGIN7, SQL batch, RPC and the tokens of the answers (MS-TDS, TDS 7.4).
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Threading
Imports Microsoft.Data.Sqlite

' One client connection, served on its own thread.
Class Polaczenie
    Private ReadOnly klient As TcpClient
    Private ReadOnly strumien As NetworkStream
    Private rozmiar As Integer = 4096
    Private nrPakietu As Integer
    Private ReadOnly spid As Integer
    Private Shared licznik As Integer = 50
    Private sesja As Sesja

    Sub New(k As TcpClient)
        klient = k
        k.NoDelay = True
        strumien = k.GetStream()
        spid = Interlocked.Increment(licznik)
    End Sub

    Sub Obsluz()
        Try
            Do
                Dim typ As Byte
                Dim d = Czytaj(typ)
                If d Is Nothing Then Exit Do
                Dim w As New Tokeny
                Select Case typ
                    Case 18 ' PRELOGIN
                        Wyslij(PreLogin())
                        Continue Do
                    Case 16 ' LOGIN7
                        If Not Zaloguj(d, w) Then
                            Wyslij(w.Bajty)
                            Exit Do
                        End If
                    Case 6 ' attention: nothing runs in the background, just acknowledge
                        w.Done(&HFD, &H20, 0)
                    Case 1, 3 ' SQL batch, RPC
                        If sesja Is Nothing Then
                            w.Blad(18456, 1, 14, "Not logged in.")
                            w.Done(&HFD, 2, 0)
                        ElseIf typ = 1 Then
                            Wsad(d, w)
                        Else
                            Rpc(d, w)
                        End If
                    Case Else
                        w.Blad(40000, 1, 16, "Unsupported TDS packet type " & typ & ".")
                        w.Done(&HFD, 2, 0)
                End Select
                Wyslij(w.Bajty)
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If sesja IsNot Nothing Then sesja.Dispose()
            klient.Close()
        End Try
    End Sub

    ' Reads one message (packets up to the one with status EOM); Nothing when the client has gone.
    Function Czytaj(ByRef typ As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim nag(7) As Byte
        Do
            If Not Pelne(nag, 8) Then Return Nothing
            typ = nag(0)
            Dim dl = nag(2) * 256 + nag(3) - 8
            Dim buf(dl - 1) As Byte
            If Not Pelne(buf, dl) Then Return Nothing
            ms.Write(buf, 0, dl)
            If (nag(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Function Pelne(b As Byte(), n As Integer) As Boolean
        Dim p = 0
        While p < n
            Dim r = strumien.Read(b, p, n - p)
            If r <= 0 Then Return False
            p += r
        End While
        Return True
    End Function

    ' Sends a tabular result message (type 4), split into packets of the negotiated size.
    Sub Wyslij(dane As Byte())
        Dim p = 0
        Do
            Dim n = Math.Min(rozmiar - 8, dane.Length - p)
            Dim pak(n + 7) As Byte
            pak(0) = 4
            pak(1) = If(p + n >= dane.Length, 1, 0)
            pak(2) = (n + 8) >> 8 : pak(3) = (n + 8) And 255
            pak(4) = spid >> 8 : pak(5) = spid And 255
            pak(6) = nrPakietu : nrPakietu = (nrPakietu + 1) Mod 256
            Array.Copy(dane, p, pak, 8, n)
            strumien.Write(pak, 0, pak.Length)
            p += n
        Loop Until p >= dane.Length
    End Sub

    ' PRELOGIN answer: VERSION, ENCRYPTION = ENCRYPT_NOT_SUP, INSTOPT, THREADID, MARS off.
    Function PreLogin() As Byte()
        Dim w As New Tokeny
        ' The ENCRYPTION option is always answered as not supported and MARS as off, whereas SQL
        ' Server can offer TLS and MARS, so a client that insists on encryption cannot connect to
        ' this stub.
        Dim opcje = {(0, 6), (1, 1), (2, 1), (3, 0), (4, 1)}
        Dim poz = opcje.Length * 5 + 1
        For Each o In opcje
            w.B(o.Item1) : w.B(poz >> 8) : w.B(poz And 255) : w.B(0) : w.B(o.Item2)
            poz += o.Item2
        Next
        w.B(&HFF)
        w.Bytes({11, 0, &HB, &HB8, 0, 0}) ' version 11.0.3000
        w.B(2) : w.B(0) : w.B(0)
        Return w.Bajty
    End Function

    ' LOGIN7: user, password (nibble-swapped and XORed with 0xA5), database, packet size.
    Function Zaloguj(d As Byte(), w As Tokeny) As Boolean
        Dim pole = Function(o As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, o), BitConverter.ToUInt16(d, o + 2) * 2)
        Dim uzytkownik = pole(40), bazaZ = pole(68)
        Dim hb = New Byte(BitConverter.ToUInt16(d, 46) * 2 - 1) {}
        Dim od = BitConverter.ToUInt16(d, 44)
        For i = 0 To hb.Length - 1
            Dim x = d(od + i) Xor &HA5
            hb(i) = ((x << 4) Or (x >> 4)) And &HFF
        Next
        ' Only the one configured login and password is accepted, unlike SQL Server, which checks
        ' the name against any of its own logins.
        If Not uzytkownik.Equals(CfgLogin, StringComparison.OrdinalIgnoreCase) OrElse Encoding.Unicode.GetString(hb) <> CfgHaslo Then
            w.Blad(18456, 1, 14, "Login failed for user '" & uzytkownik & "'.")
            w.Done(&HFD, 2, 0)
            Return False
        End If
        Dim baza = "master"
        If bazaZ <> "" Then
            baza = Bazy().Find(Function(b) b.Equals(bazaZ, StringComparison.OrdinalIgnoreCase))
            If baza Is Nothing OrElse Not Przygotuj(baza) Then
                w.Blad(4060, 1, 11, "Cannot open database """ & bazaZ & """ requested by the login. The login failed.")
                w.Blad(18456, 1, 14, "Login failed for user '" & uzytkownik & "'.")
                w.Done(&HFD, 2, 0)
                Return False
            End If
        End If
        sesja = New Sesja(If(bazaZ = "", Nothing, baza))
        w.Env(1, baza, "master")
        ' The collation sent is the same whatever the database, while SQL Server reports the
        ' collation of the database the login switched to.
        Dim p = w.Start(&HE3) ' collation Polish_CI_AS (code page 1250)
        w.B(7) : w.B(5) : w.Bytes(Tokeny.Kolacja) : w.B(0)
        w.Koniec(p)
        w.Env(2, "us_english", "")
        p = w.Start(&HAD) ' LOGINACK
        ' LOGINACK always reports TDS 7.4 and version 11.0.3000, whatever TDS version the client
        ' asked for in LOGIN7, whereas SQL Server answers with the version it negotiated.
        w.B(1) : w.Bytes({&H74, 0, 0, 4}) : w.BVar("Microsoft SQL Server") : w.Bytes({11, 0, &HB, &HB8})
        w.Koniec(p)
        Dim pakiet = BitConverter.ToInt32(d, 8)
        If pakiet < 512 OrElse pakiet > 32767 Then pakiet = 4096
        w.Env(4, pakiet.ToString(), "4096")
        w.Done(&HFD, 0, 0)
        rozmiar = pakiet
        Return True
    End Function

    ' ALL_HEADERS (TDS 7.2+) is skipped.
    Shared Function PoNaglowkach(d As Byte()) As Integer
        If d.Length >= 4 Then
            Dim n = BitConverter.ToInt32(d, 0)
            If n >= 4 AndAlso n <= d.Length Then Return n
        End If
        Return 0
    End Function

    Sub Wsad(d As Byte(), w As Tokeny)
        Dim o = PoNaglowkach(d)
        Dim wyniki As New List(Of Wynik)
        Dim blad = sesja.Wykonaj(Encoding.Unicode.GetString(d, o, d.Length - o), New List(Of SqliteParameter), wyniki)
        For i = 0 To wyniki.Count - 1
            Dim dalej = i < wyniki.Count - 1 OrElse blad IsNot Nothing
            w.Wynik(wyniki(i), &HFD, If(dalej, 1, 0))
        Next
        If blad IsNot Nothing Then
            w.Blad(blad.Value.Item1, 1, 16, blad.Value.Item2)
            w.Done(&HFD, 2, 0)
        ElseIf wyniki.Count = 0 Then
            w.Done(&HFD, 0, 0)
        End If
    End Sub

    ' RPC: sp_executesql (ProcID 10 or by name) with @stmt, @params and the values; sp_helpdb; sp_reset_connection.
    Sub Rpc(d As Byte(), w As Tokeny)
        Dim c As New Czytnik(d, PoNaglowkach(d))
        Dim nazwa = "?"
        Dim par As New List(Of SqliteParameter)
        Dim wyniki As New List(Of Wynik)
        Dim blad As (Integer, String)? = Nothing
        Try
            Dim dl = c.U16()
            ' Of the numbered procedure IDs only 10 is recognised; SQL Server also runs the
            ' others, such as sp_prepare or sp_execute, which here end as unknown procedures.
            nazwa = If(dl = &HFFFF, If(c.U16() = 10, "sp_executesql", "?"), c.Tekst(dl))
            c.U16()
            While c.Poz < d.Length AndAlso d(c.Poz) <> &H80 AndAlso d(c.Poz) <> &HFF
                Dim pn = c.Tekst(c.B())
                ' The parameter status byte is skipped, so output parameters are never sent back,
                ' while SQL Server returns their values in RETURNVALUE tokens.
                c.B()
                par.Add(New SqliteParameter(pn, c.Wartosc()))
            End While
        Catch ex As Exception
            blad = (8016, "Incoming RPC request could not be read: " & ex.Message) : nazwa = ""
        End Try
        nazwa = nazwa.ToLowerInvariant().Replace("[", "").Replace("]", "")
        nazwa = nazwa.Substring(nazwa.LastIndexOf("."c) + 1)
        Select Case nazwa
            Case ""
            Case "sp_executesql"
                If par.Count = 0 Then
                    blad = (201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
                Else
                    blad = sesja.Wykonaj(CStr(par(0).Value), par.Skip(2).ToList(), wyniki)
                End If
            Case "sp_helpdb" : wyniki.Add(Sesja.HelpDb())
            ' Nothing is reset here, whereas SQL Server clears the session state, such as
            ' temporary tables, SET options and open transactions, before the next request.
            Case "sp_reset_connection"
            Case Else : blad = (2812, "Could not find stored procedure '" & nazwa & "'.")
        End Select
        For Each x In wyniki
            w.Wynik(x, &HFF, 1)
        Next
        If blad IsNot Nothing Then
            w.Blad(blad.Value.Item1, 1, 16, blad.Value.Item2)
            w.Done(&HFE, 2, 0)
        Else
            w.B(&H79) : w.I32(0) ' RETURNSTATUS
            w.Done(&HFE, 0, 0)
        End If
    End Sub
End Class

' Writer of a token stream.
Class Tokeny
    Public Shared ReadOnly Kolacja As Byte() = {&H15, 4, &HD0, 0, 0}
    Private ReadOnly m As New MemoryStream
    Private ReadOnly w As New BinaryWriter(m)

    Function Bajty() As Byte()
        Return m.ToArray()
    End Function
    Sub B(x As Integer)
        w.Write(CByte(x And 255))
    End Sub
    Sub Bytes(x As Byte())
        w.Write(x)
    End Sub
    Sub U16(x As Integer)
        w.Write(CUShort(x And &HFFFF))
    End Sub
    Sub I32(x As Integer)
        w.Write(x)
    End Sub
    Sub I64(x As Long)
        w.Write(x)
    End Sub
    Sub Tekst(s As String)
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub BVar(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        B(s.Length) : Tekst(s)
    End Sub
    Sub USVar(s As String)
        If s.Length > 65535 Then s = s.Substring(0, 65535)
        U16(s.Length) : Tekst(s)
    End Sub
    ' A token with a 2-byte length: Start writes the type and room for the length, Koniec fills it in.
    Function Start(tok As Integer) As Long
        B(tok) : U16(0)
        Return m.Position
    End Function
    Sub Koniec(p As Long)
        Dim n = m.Position - p
        m.Position = p - 2 : U16(n) : m.Position = m.Length
    End Sub
    Sub Env(typ As Integer, nowa As String, stara As String)
        Dim p = Start(&HE3)
        B(typ) : BVar(nowa) : BVar(stara)
        Koniec(p)
    End Sub
    ' DONE (0xFD), DONEPROC (0xFE), DONEINPROC (0xFF); status 1 MORE, 2 ERROR, 0x10 COUNT, 0x20 ATTN.
    Sub Done(tok As Integer, status As Integer, liczba As Long)
        B(tok) : U16(status) : U16(0) : I64(liczba)
    End Sub
    Sub Blad(numer As Integer, stan As Integer, klasa As Integer, tekst As String)
        Dim p = Start(&HAA)
        ' The server name is fixed, the procedure name empty and the line number always 1, while
        ' SQL Server reports where the error arose.
        I32(numer) : B(stan) : B(klasa) : USVar(tekst) : BVar("SQLSTANDIN") : BVar("") : I32(1)
        Koniec(p)
    End Sub

    ' One statement's answer: COLMETADATA and ROWs when it has columns, then its DONE.
    Sub Wynik(r As Wynik, tokDone As Integer, status As Integer)
        If r.Kolumny IsNot Nothing Then
            B(&H81) : U16(r.Kolumny.Count)
            For Each k In r.Kolumny
                ' Every column is described as nullable with user type 0, whereas SQL Server
                ' reports each column's real nullability.
                I32(0) : U16(1) ' user type, flags: nullable
                Select Case k.Typ
                    Case "int" : B(&H26) : B(4)
                    Case "bigint" : B(&H26) : B(8)
                    Case "smallint" : B(&H26) : B(2)
                    Case "tinyint" : B(&H26) : B(1)
                    Case "bit" : B(&H68) : B(1)
                    Case "datetime" : B(&H6F) : B(8)
                    Case "money" : B(&H6E) : B(8)
                    Case "decimal" : B(&H6A) : B(17) : B(k.P) : B(k.S)
                    Case "float" : B(&H6D) : B(8)
                    ' Any other type name is sent as nvarchar, unlike SQL Server, which describes
                    ' each column in its own type.
                    Case Else : B(&HE7) : U16(If(k.Max, &HFFFF, 8000)) : Bytes(Kolacja)
                End Select
                BVar(k.Nazwa)
            Next
            For Each wiersz In r.Wiersze
                B(&HD1)
                For i = 0 To r.Kolumny.Count - 1
                    Wartosc(r.Kolumny(i), wiersz(i))
                Next
            Next
        End If
        If r.Liczba >= 0 Then status = status Or &H10
        B(tokDone) : U16(status) : U16(If(r.Kolumny Is Nothing, 0, &HC1)) : I64(Math.Max(r.Liczba, 0)) ' CurCmd 0xC1: SELECT, not counted as rows affected
    End Sub

    Sub Wartosc(k As Kolumna, v As Object)
        Dim pusta = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case k.Typ
            Case "int", "bigint", "smallint", "tinyint"
                If pusta Then B(0) : Return
                Dim x = CLng(v)
                Select Case k.Typ
                    Case "int" : B(4) : I32(CInt(x))
                    Case "bigint" : B(8) : I64(x)
                    Case "smallint" : B(2) : w.Write(CShort(x))
                    Case Else : B(1) : B(CInt(x))
                End Select
            Case "bit"
                If pusta Then B(0) : Return
                B(1) : B(If(CLng(v) <> 0, 1, 0))
            Case "float"
                If pusta Then B(0) : Return
                B(8) : w.Write(CDbl(v))
            Case "money"
                If pusta Then B(0) : Return
                Dim x = CLng(Math.Round(CDec(v) * 10000D))
                B(8) : I32(CInt(x >> 32)) : w.Write(CUInt(x And &HFFFFFFFFL))
            Case "decimal"
                If pusta Then B(0) : Return
                Dim x = Math.Round(CDec(v), k.S)
                Dim calk = New BigInteger(Decimal.Truncate(Math.Abs(x) * CDec(Math.Pow(10, k.S))))
                Dim bajty = calk.ToByteArray()
                Dim b16(15) As Byte
                Array.Copy(bajty, b16, Math.Min(16, bajty.Length))
                B(17) : B(If(x < 0, 0, 1)) : w.Write(b16)
            Case "datetime"
                If pusta Then B(0) : Return
                Dim t = Sesja.Data(v)
                Dim dni = (t.Date - New DateTime(1900, 1, 1)).Days
                Dim tyk = CLng(Math.Round(t.TimeOfDay.TotalMilliseconds * 0.3))
                If tyk >= 25920000 Then dni += 1 : tyk = 0
                B(8) : I32(dni) : w.Write(CUInt(tyk))
            Case Else
                If pusta Then
                    If k.Max Then I64(-1) Else U16(&HFFFF)
                    Return
                End If
                Dim bajty = Encoding.Unicode.GetBytes(Sesja.Tekst(v))
                If k.Max Then
                    I64(bajty.Length)
                    If bajty.Length > 0 Then I32(bajty.Length) : w.Write(bajty)
                    I32(0)
                Else
                    U16(bajty.Length) : w.Write(bajty)
                End If
        End Select
    End Sub
End Class

' Reader of an RPC request: parameter TYPE_INFO and value.
Class Czytnik
    Private ReadOnly d As Byte()
    Public Poz As Integer

    Sub New(dane As Byte(), od As Integer)
        d = dane : Poz = od
    End Sub
    Function B() As Integer
        Poz += 1
        Return d(Poz - 1)
    End Function
    Function U16() As Integer
        Poz += 2
        Return BitConverter.ToUInt16(d, Poz - 2)
    End Function
    Function I32() As Integer
        Poz += 4
        Return BitConverter.ToInt32(d, Poz - 4)
    End Function
    Function Bajty(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(d, Poz, r, 0, n)
        Poz += n
        Return r
    End Function
    Function Tekst(znaki As Integer) As String
        Return Encoding.Unicode.GetString(Bajty(znaki * 2))
    End Function
    ' Little-endian unsigned integer of n bytes.
    Function Liczba(n As Integer) As BigInteger
        Return New BigInteger(Bajty(n).Concat({CByte(0)}).ToArray())
    End Function
    ' PLP value: total length, then chunks ending with a zero-length chunk.
    Function Plp() As Byte()
        Dim dl = BitConverter.ToUInt64(d, Poz)
        Poz += 8
        If dl = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Bajty(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    ' TYPE_INFO then the value; gives the value as SQLite takes it (Long, Double, String, Byte(), DBNull).
    Function Wartosc() As Object
        Dim typ = B()
        Select Case typ
            Case &H26, &H68, &H6D, &H6E, &H6F, &H30, &H34, &H38, &H7F, &H32, &H3B, &H3E, &H3C, &H7A, &H3D, &H3A
                Dim dl As Integer
                Select Case typ
                    Case &H26, &H68, &H6D, &H6E, &H6F : B() : dl = B()
                    Case &H30, &H32 : dl = 1
                    Case &H34 : dl = 2
                    Case &H38, &H3B, &H7A, &H3A : dl = 4
                    Case Else : dl = 8
                End Select
                If dl = 0 Then Return DBNull.Value
                Dim x = Bajty(dl)
                Select Case typ
                    Case &H6D, &H3B, &H3E
                        Return If(dl = 4, CDbl(BitConverter.ToSingle(x, 0)), BitConverter.ToDouble(x, 0))
                    Case &H6E, &H3C, &H7A
                        Dim m = If(dl = 4, CLng(BitConverter.ToInt32(x, 0)), (CLng(BitConverter.ToInt32(x, 0)) << 32) Or BitConverter.ToUInt32(x, 4))
                        Return CDbl(m / 10000D)
                    Case &H6F, &H3D, &H3A
                        Dim t As DateTime
                        If dl = 4 Then
                            t = New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(x, 0)).AddMinutes(BitConverter.ToUInt16(x, 2))
                        Else
                            t = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(x, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(x, 4) / 0.3))
                        End If
                        Return Sesja.DataTekst(t)
                    Case Else
                        Select Case dl
                            Case 1 : Return CLng(x(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(x, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(x, 0))
                            Case Else : Return BitConverter.ToInt64(x, 0)
                        End Select
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                B() : B()
                Dim skala = B()
                Dim dl = B()
                If dl = 0 Then Return DBNull.Value
                Dim znak = B()
                Dim v = CDbl(Liczba(dl - 1)) / Math.Pow(10, skala)
                Return If(znak = 0, -v, v)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' N/VARCHAR, N/CHAR, VARBINARY, BINARY
                Dim maks = U16()
                Dim znakowy = typ <> &HA5 AndAlso typ <> &HAD
                ' The collation sent with the parameter is skipped and char and varchar values are
                ' always decoded as code page 1250, while SQL Server uses the collation the client
                ' sent.
                If znakowy Then Bajty(5)
                Dim x As Byte()
                If maks = &HFFFF Then
                    x = Plp()
                Else
                    Dim dl = U16()
                    x = If(dl = &HFFFF, Nothing, Bajty(dl))
                End If
                If x Is Nothing Then Return DBNull.Value
                If Not znakowy Then Return x
                Return If(typ = &HE7 OrElse typ = &HEF, Encoding.Unicode.GetString(x), Encoding.GetEncoding(1250).GetString(x))
            Case &H63, &H23 ' NTEXT, TEXT
                I32() : Bajty(5)
                Dim dl = I32()
                If dl = -1 Then Return DBNull.Value
                Dim x = Bajty(dl)
                Return If(typ = &H63, Encoding.Unicode.GetString(x), Encoding.GetEncoding(1250).GetString(x))
            Case &H28, &H2A ' DATEN, DATETIME2N
                Dim skala = If(typ = &H2A, B(), 0)
                Dim dl = B()
                If dl = 0 Then Return DBNull.Value
                Dim czas = If(dl > 3, CDbl(Liczba(dl - 3)) / Math.Pow(10, skala), 0)
                Dim dni = CInt(Liczba(3))
                Return Sesja.DataTekst(New DateTime(1, 1, 1).AddDays(dni).AddSeconds(czas))
            Case Else
                ' Parameter types not listed here, such as uniqueidentifier or table-valued
                ' parameters, are refused, whereas SQL Server accepts them.
                Throw New NotSupportedException("Unsupported parameter type 0x" & typ.ToString("X2") & ".")
        End Select
    End Function
End Class
