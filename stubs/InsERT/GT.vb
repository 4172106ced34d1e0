' Stand-in for Subiekt GT's Sfera API (InsERT), which can't be had here. It works on the same
' database through SqlClient. Only the members the program calls exist.
Imports System.Data.SqlClient

Public Enum AutentykacjaEnum
    gtaAutentykacjaWindows
    gtaAutentykacjaMieszana
End Enum

Public Class GT
    Public Property Serwer As String = ""
    Public Property Baza As String = ""
    Public Property Autentykacja As AutentykacjaEnum = AutentykacjaEnum.gtaAutentykacjaMieszana
    Public Property Uzytkownik As String = ""
    Public Property UzytkownikHaslo As String = ""
    ''' <summary>The operator as the program lists it: uz_Nazwisko + " " + uz_Imie.</summary>
    Public Property [Operator] As String = ""
    ''' <summary>The operator's password in its stored form (Dodatki.Szyfruj).</summary>
    Public Property OperatorHaslo As String = ""

    ''' <summary>
    ''' Connects to the database and logs the operator in. Both arguments are accepted and
    ''' ignored. Any failure throws, with the connection closed.
    ''' </summary>
    Public Function Uruchom(trybUruchomienia As Integer, trybPracy As Integer) As Subiekt
        Dim polaczenie As String = "server=" + Serwer.Trim + ";"
        If Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows Then
            polaczenie += "Integrated Security=SSPI"
        Else
            polaczenie += "uid=" + Uzytkownik.Trim + ";pwd=" + UzytkownikHaslo
        End If
        polaczenie += ";database=" + Baza.Trim
        Dim con As New SqlConnection(polaczenie)
        Try
            con.Open()
        Catch ex As Exception
            con.Dispose()
            Throw New Exception("Sfera: nie można połączyć się z bazą " + Baza + " na serwerze " + Serwer + ": " + ex.Message, ex)
        End Try
        Try
            Dim dodatki As New Dodatki
            Dim znaleziony As Boolean = False
            Dim hasloOk As Boolean = False
            Using cmd As New SqlCommand("SELECT uz_Nazwisko, uz_Imie, uz_Haslo FROM pd_uzytkownik", con)
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        ' Compared in VB, the way the program builds the name for its list.
                        Dim nazwa As String = (Tekst(rd(0)) + " " + Tekst(rd(1))).Trim
                        If nazwa = [Operator].Trim Then
                            znaleziony = True
                            ' A user with no stored password has the stored form of "".
                            Dim haslo As String = Tekst(rd(2))
                            If haslo.Trim = "" Then haslo = dodatki.Szyfruj("")
                            If dodatki.SzyfrySaRowne(haslo, OperatorHaslo) Then hasloOk = True
                        End If
                    End While
                End Using
            End Using
            If Not znaleziony Then Throw New Exception("Sfera: nie ma operatora """ + [Operator] + """ w bazie " + Baza + ".")
            If Not hasloOk Then Throw New Exception("Sfera: błędne hasło operatora """ + [Operator] + """.")
        Catch
            con.Dispose()
            Throw
        End Try
        Return New Subiekt(con)
    End Function

    Friend Shared Function Tekst(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return v.ToString
    End Function
End Class
