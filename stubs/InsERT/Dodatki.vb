' Stand-in for Subiekt GT's Sfera API (InsERT), which can't be had here. It works on the same
' database through SqlClient. Only the members the program calls exist.
Imports System.Security.Cryptography
Imports System.Text

Public Class Dodatki
    ''' <summary>
    ''' The stored form of a password, as pd_uzytkownik.uz_Haslo holds it: the lowercase hex
    ''' SHA-256 of the text's UTF-8 bytes.
    ''' </summary>
    Public Function Szyfruj(tekst As String) As String
        Dim sb As New StringBuilder
        Using sha As SHA256 = SHA256.Create()
            For Each b As Byte In sha.ComputeHash(Encoding.UTF8.GetBytes(If(tekst, "")))
                sb.Append(b.ToString("x2"))
            Next
        End Using
        Return sb.ToString
    End Function

    ''' <summary>Whether two stored forms are the same (hex digits compared without case).</summary>
    Public Function SzyfrySaRowne(szyfr1 As String, szyfr2 As String) As Boolean
        Return String.Equals(If(szyfr1, "").Trim, If(szyfr2, "").Trim, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
