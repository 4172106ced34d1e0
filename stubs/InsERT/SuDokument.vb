' Stand-in for Subiekt GT's Sfera API (InsERT), which can't be had here. It works on the same
' database through SqlClient. Only the members the program calls exist.
' Amounts are kept as Decimal and shown as Double, in the document's currency; the database
' holds the PLN amounts, converted with dok_WalutaKurs.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class SuDokument
    Private ReadOnly con As SqlConnection
    Private ReadOnly id As Integer
    Private ReadOnly kurs As Decimal
    Private ReadOnly lista As New List(Of SuPozycja)
    Public Property AutoPrzeliczanie As Boolean = False
    Public Property Uwagi As String = ""

    Friend Sub New(polaczenie As SqlConnection, iddok As Integer)
        con = polaczenie
        id = iddok
        Using cmd As New SqlCommand("SELECT dok_WalutaKurs, dok_Uwagi FROM dok__dokument WHERE dok_Id=@id", con)
            cmd.Parameters.AddWithValue("@id", id)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                If Not rd.Read() Then Throw New Exception("Sfera: nie ma dokumentu o identyfikatorze " + id.ToString + ".")
                kurs = Liczba(rd(0))
                If kurs <= 0 Then kurs = 1
                Uwagi = GT.Tekst(rd(1))
            End Using
        End Using
        Using cmd As New SqlCommand("SELECT ob_Id, ob_Ilosc, ob_CenaWaluta, ob_Rabat, ob_VatProc, ob_Opis FROM dok_pozycja WHERE ob_DokHanId=@id ORDER BY ob_Id", con)
            cmd.Parameters.AddWithValue("@id", id)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    Dim cena As Decimal = Liczba(rd(2))
                    ' The discount is taken off the unit price and rounded to grosze, as stored.
                    cena -= Zaokr(cena * Liczba(rd(3)) / 100, 2)
                    lista.Add(New SuPozycja(Convert.ToInt32(rd(0)), lista.Count + 1, Liczba(rd(1)), cena, Liczba(rd(4)), GT.Tekst(rd(5))))
                End While
            End Using
        End Using
    End Sub

    ''' <summary>The lines in their order by ob_Id.</summary>
    Public ReadOnly Property Pozycje As IEnumerable(Of SuPozycja)
        Get
            Return lista
        End Get
    End Property

    ''' <summary>The net total in the document's currency: the sum of the lines' net values.</summary>
    Public ReadOnly Property WartoscNetto As Double
        Get
            Dim suma As Decimal = 0
            For Each poz As SuPozycja In lista
                suma += poz.wartosc
            Next
            Return CDbl(suma)
        End Get
    End Property

    ''' <summary>Totals are always summed from the lines, so there is nothing left to recalculate.</summary>
    Public Sub Przelicz()
    End Sub

    ''' <summary>
    ''' Writes the changed lines (without discount, at the new price), then the document's VAT
    ''' rows and header totals summed again from all its lines, and the remarks.
    ''' </summary>
    Public Sub Zapisz()
        For Each poz As SuPozycja In lista
            If poz.wartosc <> poz.wartoscOryg Then
                Dim cena As Decimal = Zaokr(poz.cena, 4)
                Dim netto As Decimal = Zaokr(poz.wartosc * kurs, 2)
                Dim vat As Decimal = Zaokr(netto * poz.vatProc / 100, 2)
                Wykonaj("UPDATE dok_pozycja SET ob_Rabat=@rabat, ob_CenaWaluta=@cena, ob_CenaNetto=@cenanetto, ob_WartNetto=@netto, ob_WartVat=@vat, ob_WartBrutto=@brutto, ob_Opis=@opis WHERE ob_Id=@id",
                        "@rabat", 0D, "@cena", cena, "@cenanetto", Zaokr(cena * kurs, 2), "@netto", netto, "@vat", vat, "@brutto", netto + vat, "@opis", poz.Opis, "@id", poz.obId)
            ElseIf poz.Opis <> poz.opisOryg Then
                Wykonaj("UPDATE dok_pozycja SET ob_Opis=@opis WHERE ob_Id=@id", "@opis", poz.Opis, "@id", poz.obId)
            End If
        Next
        ' Net and VAT per rate, signed by ob_Znak, from every line of the document.
        Dim stawki As New Dictionary(Of Integer, Decimal())
        Using cmd As New SqlCommand("SELECT ob_VatId, ob_Znak, ob_WartNetto, ob_WartVat FROM dok_pozycja WHERE ob_DokHanId=@id", con)
            cmd.Parameters.AddWithValue("@id", id)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    Dim vatId As Integer = Convert.ToInt32(rd(0))
                    Dim znak As Decimal = If(IsDBNull(rd(1)), 1D, Liczba(rd(1)))
                    If Not stawki.ContainsKey(vatId) Then stawki(vatId) = New Decimal() {0, 0}
                    stawki(vatId)(0) += znak * Liczba(rd(2))
                    stawki(vatId)(1) += znak * Liczba(rd(3))
                End While
            End Using
        End Using
        Dim vtIds As New List(Of Integer)
        Using cmd As New SqlCommand("SELECT vt_VatId FROM dok_Vat WHERE vt_DokId=@id", con)
            cmd.Parameters.AddWithValue("@id", id)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    vtIds.Add(Convert.ToInt32(rd(0)))
                End While
            End Using
        End Using
        Dim sumaNetto As Decimal = 0
        Dim sumaVat As Decimal = 0
        For Each vatId As Integer In vtIds
            Dim s As Decimal() = If(stawki.ContainsKey(vatId), stawki(vatId), New Decimal() {0, 0})
            Wykonaj("UPDATE dok_Vat SET vt_WartNetto=@netto, vt_WartVat=@vat WHERE vt_DokId=@id AND vt_VatId=@vatid",
                    "@netto", s(0), "@vat", s(1), "@id", id, "@vatid", vatId)
            sumaNetto += s(0)
            sumaVat += s(1)
        Next
        ' A rate the lines use but the summary lacks gets its row.
        For Each vatId As Integer In stawki.Keys
            If Not vtIds.Contains(vatId) Then
                Wykonaj("INSERT INTO dok_Vat (vt_DokId, vt_VatId, vt_WartNetto, vt_WartVat) VALUES (@id, @vatid, @netto, @vat)",
                        "@id", id, "@vatid", vatId, "@netto", stawki(vatId)(0), "@vat", stawki(vatId)(1))
                sumaNetto += stawki(vatId)(0)
                sumaVat += stawki(vatId)(1)
            End If
        Next
        Wykonaj("UPDATE dok__dokument SET dok_WartNetto=@netto, dok_WartVat=@vat, dok_WartBrutto=@brutto, dok_Uwagi=@uwagi WHERE dok_Id=@id",
                "@netto", sumaNetto, "@vat", sumaVat, "@brutto", sumaNetto + sumaVat, "@uwagi", If(Uwagi, ""), "@id", id)
        For Each poz As SuPozycja In lista
            poz.wartoscOryg = poz.wartosc
            poz.opisOryg = poz.Opis
        Next
    End Sub

    ''' <summary>Nothing is held open for a document; the connection belongs to Subiekt.</summary>
    Public Sub Zamknij()
    End Sub

    ' Runs one statement with its parameters given as name, value pairs.
    Private Sub Wykonaj(sql As String, ParamArray parametry() As Object)
        Using cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To parametry.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(parametry(i)), parametry(i + 1))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Shared Function Liczba(v As Object) As Decimal
        If v Is Nothing OrElse IsDBNull(v) Then Return 0
        Return Convert.ToDecimal(v)
    End Function

    ' Rounds half away from zero, as SQL Server's ROUND does.
    Friend Shared Function Zaokr(v As Decimal, miejsca As Integer) As Decimal
        Return Math.Round(v, miejsca, MidpointRounding.AwayFromZero)
    End Function
End Class

Public Class SuPozycja
    Friend ReadOnly obId As Integer
    Friend ReadOnly vatProc As Decimal
    Friend ReadOnly ilosc As Decimal
    Friend cena As Decimal
    Friend wartosc As Decimal
    Friend wartoscOryg As Decimal
    Friend opisOryg As String
    Private opisPoz As String

    Friend Sub New(id As Integer, nr As Integer, iloscPoz As Decimal, cenaPoRabacie As Decimal, vatProcent As Decimal, opisTekst As String)
        obId = id
        Lp = nr
        ilosc = iloscPoz
        vatProc = vatProcent
        cena = cenaPoRabacie
        wartosc = SuDokument.Zaokr(ilosc * cena, 2)
        wartoscOryg = wartosc
        opisPoz = opisTekst
        opisOryg = opisTekst
    End Sub

    ''' <summary>The line's position in the document, from 1.</summary>
    Public ReadOnly Property Lp As Integer

    Public Property Opis As String
        Get
            Return opisPoz
        End Get
        Set(value As String)
            opisPoz = If(value, "")
        End Set
    End Property

    Public ReadOnly Property IloscJm As Double
        Get
            Return CDbl(ilosc)
        End Get
    End Property

    ''' <summary>The unit net price after discount.</summary>
    Public ReadOnly Property CenaNettoPoRabacie As Double
        Get
            Return CDbl(cena)
        End Get
    End Property

    ''' <summary>
    ''' The line's net value after discount. Setting it keeps the value as set and makes the price
    ''' value / quantity; with no quantity the price stays.
    ''' </summary>
    Public Property WartoscNettoPoRabacie As Double
        Get
            Return CDbl(wartosc)
        End Get
        Set(value As Double)
            wartosc = CDec(value)
            If ilosc <> 0 Then cena = wartosc / ilosc
        End Set
    End Property
End Class
