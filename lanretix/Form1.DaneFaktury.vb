' Loads one invoice document, its payer address, its positions, its VAT summary and its totals
' from the database into tables shared across the form, optionally converting amounts to a
' different exchange rate given as text. One function picks one SQL text per stage from the
' document's dok_typ and dok_Podtyp, the wal argument and the form-level sprzcen flag, then runs
' it through Wspolne_RALSAZA.sql_Select. The stages run in a fixed order. The document row has to
' come first because its stored rate, payer address id and stored totals feed the later stages,
' and the final totals are written back into it. Any failed query or data check stops the load and
' returns False, so True means every stage succeeded.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits Form

    Private pozycja_slowa As Integer

#Region "Pomocnicza"
    ''' <summary>
    ''' Fills dokument, adres, pozycje, vat and dtwarwal in that order, and, when wal is set, also
    ''' fills the local dtVatTowar. Errors are reported either through the message text passed to
    ''' sql_Select or through blad, and both paths return False. kurs is the target rate as text,
    ''' and id is the dok_id of the document.
    ''' </summary>
    Private Function load_dane_fakt(ByVal id As Long, ByVal kurs As String, ByVal wal As Boolean) As Boolean 'wal - z własnego modułu wywolana, jest to informacja do pobrania odpowiednich pól do kalkulacji lub pokazania, robimy przeliczenie na dane waluty - wartosc
        'faktury pobierane sa ze wzgledu na cene sprzedazy
        Dim dtVatTowar As New DataTable
        ' Set from dok_typ. Only dok_typ = 1 counts as not ex, and that case computes position
        ' amounts from ob_cenawaluta rather than from the stored base-currency values.
        Dim jestex As Boolean
        ' Set from dok_Podtyp. When true, every position and VAT query reads vwDokPozycjaFinalna
        ' instead of dok_pozycja alone.
        Dim jestvatex As Boolean = False
        ' wkurs is the requested target rate, jkurs is the rate stored on the document, and the
        ' three sums collect VAT rows when sprzcen is set.
        Dim wkurs, jkurs, suma_netto, suma_vat, suma_brutto As Double
        Dim wiersz As DataRow
        Dim kurs2 As String
        Dim sqltxt As String = ""
        ' The document is read by its numeric id. Every later stage reads dokument.Rows(0), so
        ' this table must be filled first.
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, dokument, "select * from dok__dokument where dok_id=" & id.ToString.Trim, "Błąd ustawienia odczytu danych faktur.") Then
            load_dane_fakt = False
            Exit Function
        End If
        ' Only more than one row is rejected here, because a duplicate id would make Rows(0) an
        ' arbitrary pick.
        If dokument.Rows.Count > 1 Then
            blad("Więcej niż jeden dokument z danym ID, błąd danych " & dokument.Rows.Count.ToString)
            load_dane_fakt = False
            Exit Function
        End If
        ' Any dok_typ other than 1 selects the branches that rescale stored amounts by
        ' /kurs2*kurs, instead of recomputing them from the foreign price.
        If dokument.Rows(0).Item("dok_typ") = 1 Then
            jestex = False
        Else
            jestex = True
        End If
        If dokument.Rows(0).Item("dok_Podtyp") = 2 Then 'czy to faktura dla rozrachunku a nie magazynowa
            jestvatex = True
        Else
            jestvatex = False
        End If
        ' Val reads the leading number with a dot as the decimal point, so "4.3000" gives 4.3.
        Try
            wkurs = Val(kurs)
        Catch ex As Exception
            wkurs = 1
        End Try
        ' Rewrites kurs with the invariant culture so the value inserted into the SQL text always
        ' has a dot as its decimal separator, whatever the machine's regional settings are.
        kurs = wkurs.ToString(Globalization.CultureInfo.InvariantCulture)
        ' jkurs is the rate the document was issued at. Dividing a stored base-currency amount by
        ' it gives the foreign amount.
        jkurs = CDbl(dokument.Rows(0).Item("dok_walutakurs"))
        ' Formats the stored rate with four decimals and forces a dot, so a rate of 4.25 is
        ' inserted into the SQL as 4.2500.
        kurs2 = (jkurs.ToString("#####0.0000")).Replace(",", ".")
        ' The payer address is read by the address-history id stored on the document row. It must
        ' also match exactly one row.
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, adres, "select * from adr_historia where adrh_id=" & dokument.Rows(0).Item("dok_PlatnikAdreshId").ToString.Trim, "Błąd ustawienia odczytu danych adresu.") Then
            load_dane_fakt = False
            Exit Function
        End If
        If adres.Rows.Count > 1 Then
            blad("Więcej niż jedna historia adresu z danym ID, błąd danych")
            load_dane_fakt = False
            Exit Function
        End If

        'dane do wypełnienia
        '1. Pozycje faktury (tu jest chyba największy schemat, jest 6 opcji)
        '2. Vat faktury
        '3. Podliczenie faktury (podliczenie faktury dla wypełnienia w walucie obcej, a dla być może w złotówkach, bo pokazujemy również
        If jestvatex Then
            ' In this branch the conversion is always applied, whatever wal is: the stored net
            ' price is divided by kurs2, rounded to 2 places, multiplied by kurs, and then by
            ' ob_iloscmag (the warehouse quantity, which is returned as ob_Ilosc).
            If sprzcen Then
                'wyliczamy na cenę sprzedaży, jest to sprzeddaz papierem ale to jest na razie nieistotne
                sqltxt = "SELECT ABS (vwDokPozycjaFinalna.ob_znak) AS ob_znak, vwDokPozycjaFinalna.Ob_IloscMag AS ob_Ilosc, vwDokPozycjaFinalna.ob_Jm, "
                ' With sprzcen, VAT is taken from the already rounded converted net. Example: a
                ' price of 425.00 at kurs2 4.2500 gives 100.00, at kurs 4.3 and quantity 3 the net
                ' is 1290.00, and VAT at 23 is ROUND(1290*0.23,2) = 296.70.
                sqltxt = sqltxt & "ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2)*vwDokPozycjaFinalna.ob_VatProc/100,2) AS ob_WartVat, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & ",2) as ob_CenaNetto, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartNetto, "
                ' The position name falls back to ob_opis when there is no goods record. Carriage
                ' returns and line feeds are replaced by spaces, then the text is trimmed and cut
                ' to 40 characters. Missing symbol, PKWiU and SWW become empty strings.
                sqltxt = sqltxt & "vwDokPozycjaFinalna.ob_VatProc, vwDokPozycjaFinalna.ob_Rabat, ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                sqltxt = sqltxt & "FROM vwDokPozycjaFinalna INNER JOIN dok_pozycja ON vwDokPozycjaFinalna.ob_id=dok_pozycja.ob_id INNER JOIN sl_stawkavat ON dok_pozycja.ob_vatid=vat_id LEFT JOIN tw__towar ON vwDokPozycjaFinalna.ob_TowId=tw_id "
                sqltxt = sqltxt & "WHERE vwDokPozycjaFinalna.ob_Dokhanid=" & id.ToString.Trim
            Else
                ' ob_znak is returned as its absolute value here, so position signs are not
                ' carried into this result.
                sqltxt = "SELECT ABS (vwDokPozycjaFinalna.ob_znak) AS ob_znak, vwDokPozycjaFinalna.Ob_IloscMag AS ob_Ilosc, vwDokPozycjaFinalna.ob_Jm, "
                ' Without sprzcen, VAT is rounded in the foreign currency first and then
                ' multiplied by kurs. Example: 100.00*3*23/100 = 69.00, times 4.3 gives 296.70.
                ' Other inputs can round differently from the sprzcen variant.
                sqltxt = sqltxt & "ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*vwDokPozycjaFinalna.ob_iloscmag*vwDokPozycjaFinalna.ob_VatProc/100,2)*" & kurs & ",2) AS ob_WartVat, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & ",2) as ob_CenaNetto, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartNetto, "
                sqltxt = sqltxt & "vwDokPozycjaFinalna.ob_VatProc, vwDokPozycjaFinalna.ob_Rabat, ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                sqltxt = sqltxt & "FROM vwDokPozycjaFinalna INNER JOIN dok_pozycja ON vwDokPozycjaFinalna.ob_id=dok_pozycja.ob_id INNER JOIN sl_stawkavat ON dok_pozycja.ob_vatid=vat_id LEFT JOIN tw__towar ON vwDokPozycjaFinalna.ob_TowId=tw_id "
                sqltxt = sqltxt & "WHERE vwDokPozycjaFinalna.ob_Dokhanid=" & id.ToString.Trim
            End If
        Else
            ' wal is set when the caller wants position amounts recomputed at kurs. Otherwise the
            ' stored net and VAT values are kept, except for the unit price.
            If wal Then
                If Not jestex Then
                    If sprzcen Then
                        ' Applies the percentage discount to the foreign price first, rounded to 2
                        ' places. Example: a price of 50.00 with a discount of 10 gives 45.00, at
                        ' kurs 4 that is 180.00, quantity 2 gives a net of 360.00, and VAT at 23
                        ' is 82.80.
                        sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ROUND (ROUND (ob_ilosc*(ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2)*ob_VatProc/100,2) AS 'ob_WartVat', "
                        sqltxt = sqltxt & "ROUND ((ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) AS 'ob_Cenanetto', ROUND (ob_ilosc*(ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) AS 'ob_WartNetto', ob_VatProc, ob_Rabat, "
                        sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                        sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                    Else
                        ' Here VAT is rounded on the foreign amount before conversion. With the
                        ' same example, ROUND(2*0.23*45,2) = 20.70, and times 4 gives 82.80.
                        sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ROUND (ROUND (ob_ilosc*ob_VatProc/100*(ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2)),2)*" & kurs & ",2) AS 'ob_WartVat', "
                        sqltxt = sqltxt & "ROUND ((ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) AS 'ob_Cenanetto', ROUND (ob_ilosc*(ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) AS 'ob_WartNetto', ob_VatProc, ob_Rabat, "
                        sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                        sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                    End If
                Else
                    If sprzcen Then
                        ' With dok_typ other than 1, the stored amounts are converted by
                        ' /kurs2*kurs; the VAT rate is kept. In this variant VAT is recomputed
                        ' from the converted net.
                        sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ROUND (ROUND (ob_WartNetto/" & kurs2 & "*" & kurs & ",2)*ob_VatProc/100,2) AS ob_WartVat, ROUND (ob_Cenanetto/" & kurs2 & "*" & kurs & ",2) AS 'ob_Cenanetto', "
                        sqltxt = sqltxt & "ROUND (ob_WartNetto/" & kurs2 & "*" & kurs & ",2) as ob_WartNetto, ob_VatProc, ob_Rabat, "
                        sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                        sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                    Else
                        ' Converts the stored VAT directly instead of recomputing it, so the
                        ' document's own per-line VAT rounding is kept.
                        sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ROUND (ob_WartVat/" & kurs2 & "*" & kurs & ",2) AS ob_WartVat, ROUND (ob_Cenanetto/" & kurs2 & "*" & kurs & ",2) AS 'ob_Cenanetto', "
                        sqltxt = sqltxt & "ROUND (ob_WartNetto/" & kurs2 & "*" & kurs & ",2) as ob_WartNetto, ob_VatProc, ob_Rabat, "
                        sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                        sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                    End If
                End If
            Else
                If sprzcen Then
                    ' Not wal: the stored net is kept as it is. With sprzcen, VAT is recomputed as
                    ' 2-place-rounded net times rate, while the unit price is still derived from
                    ' ob_cenawaluta, the discount and kurs.
                    sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ROUND (ob_WartNetto*ob_VatProc/100,2) as ob_WartVat, ROUND ((ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) as 'ob_Cenanetto', ob_WartNetto, ob_VatProc, ob_Rabat, "
                    sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                    sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                Else
                    ' Not wal and not sprzcen: stored net and VAT are returned unchanged. Only
                    ' ob_Cenanetto is recomputed from the foreign price.
                    sqltxt = "SELECT ob_znak, ob_Ilosc, ob_Jm, ob_WartVat, ROUND ((ob_cenawaluta-ROUND (ob_cenawaluta*ob_rabat/100,2))*" & kurs & ",2) as 'ob_Cenanetto', ob_WartNetto, ob_VatProc, ob_Rabat, "
                    sqltxt = sqltxt & "ISNULL (tw_symbol,'') as tw_symbol, LEFT (LTRIM (RTRIM (ISNULL (tw_nazwa, REPLACE (REPLACE (ob_opis, CHAR (13),' '), char (10),' ')))),40) as tw_nazwa, ISNULL (tw_PKWiU,'') as tw_PKWiU, ISNULL (tw_SWW,'') as tw_SWW, vat_symbol "
                    sqltxt = sqltxt & "FROM dok_pozycja INNER JOIN sl_stawkavat ON ob_vatid=vat_id LEFT JOIN tw__towar ON ob_TowId=tw_id WHERE ob_Dokhanid=" & id.ToString.Trim
                End If
            End If
        End If
        ' The selected position query fills pozycje. An empty result is not rejected until the
        ' final check.
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, pozycje, sqltxt, "Błąd ustawienia odczytu pozycji faktury.") Then
            load_dane_fakt = False
            Exit Function
        End If
        'od razu podsumowujemy VAT w obcej walucie dla każdego przypadku
        If jestvatex Then
            ' When sprzcen is set with this document subtype, the VAT rows are built by summing
            ' the same per-line formulas as the positions, grouped by rate. That makes the summary
            ' match the position list.
            If wal Then
                If sprzcen Then
                    ' The grouping uses vat_id, vat_nazwa, vat_symbol and vat_stawka. Rows come
                    ' out with the highest rate first, and vat_symbol is exposed as vt_vatproc.
                    sqltxt = "SELECT vat_nazwa, vat_symbol as vt_vatproc, SUM (ob_WartNetto) as vt_wartnetto , SUM (ob_WartVat) as vt_wartvat, SUM (ob_WartBrutto) as vt_wartbrutto FROM "
                    sqltxt = sqltxt & "(SELECT ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2)*vwDokPozycjaFinalna.ob_VatProc/100,2) + ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartBrutto, "
                    sqltxt = sqltxt & "ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2)*vwDokPozycjaFinalna.ob_VatProc/100,2) AS ob_WartVat, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartNetto, "
                    sqltxt = sqltxt & "vat_symbol, vat_nazwa, vat_id, vat_stawka "
                    sqltxt = sqltxt & "FROM vwDokPozycjaFinalna INNER JOIN dok_pozycja ON vwDokPozycjaFinalna.ob_id=dok_pozycja.ob_id INNER JOIN sl_stawkavat ON dok_pozycja.ob_vatid=sl_stawkavat.vat_id "
                    sqltxt = sqltxt & "WHERE vwDokPozycjaFinalna.ob_Dokhanid=" & id.ToString.Trim & " ) as poz GROUP BY vat_id, vat_nazwa, vat_symbol, vat_stawka ORDER BY vat_stawka DESC"
                Else
                    ' Without sprzcen, the stored per-rate totals from dok_Vat are converted. Net
                    ' and VAT are each rounded twice, and the gross is the sum of the two
                    ' converted values.
                    sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                End If
            Else
                ' This query is the same as the wal variant above, so for this subtype wal does
                ' not change the VAT summary when sprzcen is set.
                If sprzcen Then
                    sqltxt = "SELECT vat_nazwa, vat_symbol as vt_vatproc, SUM (ob_WartNetto) as vt_wartnetto , SUM (ob_WartVat) as vt_wartvat, SUM (ob_WartBrutto) as vt_wartbrutto FROM "
                    sqltxt = sqltxt & "(SELECT ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2)*vwDokPozycjaFinalna.ob_VatProc/100,2) + ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartBrutto, "
                    sqltxt = sqltxt & "ROUND (ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2)*vwDokPozycjaFinalna.ob_VatProc/100,2) AS ob_WartVat, ROUND (ROUND (vwDokPozycjaFinalna.ob_Cenanetto/" & kurs2 & ",2)*" & kurs & "*vwDokPozycjaFinalna.ob_iloscmag,2) as ob_WartNetto, "
                    sqltxt = sqltxt & "vat_symbol, vat_nazwa, vat_id, vat_stawka "
                    sqltxt = sqltxt & "FROM vwDokPozycjaFinalna INNER JOIN dok_pozycja ON vwDokPozycjaFinalna.ob_id=dok_pozycja.ob_id INNER JOIN sl_stawkavat ON dok_pozycja.ob_vatid=sl_stawkavat.vat_id "
                    sqltxt = sqltxt & "WHERE vwDokPozycjaFinalna.ob_Dokhanid=" & id.ToString.Trim & " ) as poz GROUP BY vat_id, vat_nazwa, vat_symbol, vat_stawka ORDER BY vat_stawka DESC"
                Else
                    ' The stored dok_Vat totals are taken as they are. The gross is recomputed as
                    ' net plus VAT.
                    sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, vt_wartnetto, vt_wartvat, vt_wartnetto+ vt_wartvat as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                End If
            End If
        Else
            If wal Then
                If Not jestex Then
                    If sprzcen Then
                        ' With sprzcen, only the net is converted, and VAT is recalculated from
                        ' vat_stawka. Example: a stored net of 425.00 at 4.2500 becomes 100.00, at
                        ' kurs 4.3 that is 430.00, and VAT at 23 is 98.90.
                        sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                    Else
                        ' Without sprzcen, stored net and stored VAT are converted separately, so
                        ' the document's original VAT rounding carries through.
                        sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                    End If
                Else
                    If sprzcen Then
                        sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                    Else
                        sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (vt_wartvat/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                    End If
                End If
            Else
                If sprzcen Then
                    ' Even when wal is not set, the sprzcen variant converts the net and
                    ' recomputes VAT, the same as the wal variant.
                    sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2) as vt_wartnetto , round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartvat, round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)+round (round (round (vt_wartnetto/" & kurs2 & ",2)*" & kurs & ",2)*vat_stawka/100,2) as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                Else
                    ' The only VAT query in this subtype that reads dok_Vat without any rate
                    ' conversion.
                    sqltxt = "select vat_nazwa, vat_symbol as vt_vatproc, vt_wartnetto, vt_wartvat, vt_wartnetto+ vt_wartvat as vt_wartbrutto from dok_Vat, sl_stawkavat where vt_DokId=" & id.ToString.Trim & " and vat_id=vt_vatid order by vat_stawka desc"
                End If

            End If

        End If
        ' The selected VAT query fills vat, one row per rate. Later steps sum this table when
        ' sprzcen is set.
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, vat, sqltxt, "Błąd ustawienia odczytu danych vat.") Then
            load_dane_fakt = False
            Exit Function
        End If
        '3. Podliczenie dokumentu
        If wal Then
            ' Each rate's stored net and VAT are converted and rounded before summing, so the
            ' totals equal the sum of the converted rate rows, not a conversion of the raw sum.
            sqltxt = "Select Sum (round (round (vt_WartNetto/" & kurs2 & ",2)*" & kurs & ",2)) as dok_WartNetto, Sum (round (round (vt_WartVat/" & kurs2 & ",2)*" & kurs & ",2)) as dok_WartVat, Sum (round (round (vt_WartNetto/" & kurs2 & ",2)*" & kurs & ",2)) + Sum (round (round (vt_WartVat/" & kurs2 & ",2)*" & kurs & ",2)) as dok_WartBrutto From dok_vat where vt_dokid=" & id.ToString.Trim
        Else
            sqltxt = "Select Sum (vt_WartNetto) as dok_WartNetto, Sum (vt_WartVat) as dok_WartVat, Sum (vt_WartNetto) + Sum (vt_WartVat) as dok_WartBrutto From dok_vat where vt_dokid=" & id.ToString.Trim
        End If
        ' dtwarwal receives one row of document totals. A missing row stops the load, because the
        ' sprzcen step writes into dtwarwal.Rows(0).
        If Not Wspolne_RALSAZA.sql_Select(myConnection, True, dtwarwal, sqltxt, "Błąd podliczenia dokumentu w walucie.") Then
            load_dane_fakt = False
            Exit Function
        ElseIf dtwarwal.Rows.Count = 0 Then
            blad("Błąd podliczenia dokumentu w walucie. Opis błędu: Brak stawek w podliczeniu")
            load_dane_fakt = False
            Exit Function
        End If
        If wal Then
            If jestvatex Then
                ' Sums foreign-currency net and VAT per VAT rate, then multiplies each rate's
                ' total by kurs and rounds it. Here ob_znak is not applied, unlike the dok_pozycja
                ' variant.
                sqltxt = "Select  Sum (round (vat_WartNetto*" & kurs & ",2)) as pds_WartNetto, Sum (round (vat_WartVat*" & kurs & ",2)) as pds_WartVat, Sum (round (vat_WartBrutto*" & kurs & ",2)) as pds_WartBrutto From (select SUM (round (vwDokPozycjaFinalna.ob_iloscmag*vwDokPozycjaFinalna.ob_VatProc/100*(vwDokPozycjaFinalna.ob_cenawaluta-round (vwDokPozycjaFinalna.ob_cenawaluta*vwDokPozycjaFinalna.ob_rabat/100,2)),2))+SUM (vwDokPozycjaFinalna.ob_iloscmag*(vwDokPozycjaFinalna.ob_cenawaluta-round (vwDokPozycjaFinalna.ob_cenawaluta*vwDokPozycjaFinalna.ob_rabat/100,2))) as vat_WartBrutto, SUM (round (vwDokPozycjaFinalna.ob_iloscmag*vwDokPozycjaFinalna.ob_VatProc/100*(vwDokPozycjaFinalna.ob_cenawaluta-round (vwDokPozycjaFinalna.ob_cenawaluta*vwDokPozycjaFinalna.ob_rabat/100,2)),2)) as 'vat_WartVat',  SUM (vwDokPozycjaFinalna.ob_iloscmag*(vwDokPozycjaFinalna.ob_cenawaluta-round (vwDokPozycjaFinalna.ob_cenawaluta*vwDokPozycjaFinalna.ob_rabat/100,2))) as 'vat_WartNetto', dok_pozycja.ob_Vatid from vwDokPozycjaFinalna, dok_pozycja where vwDokPozycjaFinalna.ob_Dokhanid=" & id.ToString.Trim & " and vwDokPozycjaFinalna.ob_id=dok_pozycja.ob_id group by ob_vatid) as aa"
            Else
                ' Each position is multiplied by ob_znak, so positions with a negative sign reduce
                ' the totals. Net is summed unrounded per line, and VAT is rounded per line.
                sqltxt = "Select  Sum (round (vat_WartNetto*" & kurs & ",2)) as pds_WartNetto, Sum (round (vat_WartVat*" & kurs & ",2)) as pds_WartVat, Sum (round (vat_WartBrutto*" & kurs & ",2)) as pds_WartBrutto From (select SUM (ob_znak*round (ob_ilosc*ob_VatProc/100*(ob_cenawaluta-round (ob_cenawaluta*ob_rabat/100,2)),2))+SUM (ob_znak*ob_ilosc*(ob_cenawaluta-round (ob_cenawaluta*ob_rabat/100,2))) as vat_WartBrutto, SUM (ob_znak*round (ob_ilosc*ob_VatProc/100*(ob_cenawaluta-round (ob_cenawaluta*ob_rabat/100,2)),2)) as 'vat_WartVat',  SUM (ob_znak*ob_ilosc*(ob_cenawaluta-round (ob_cenawaluta*ob_rabat/100,2))) as 'vat_WartNetto', ob_Vatid from dok_pozycja where ob_Dokhanid=" & id.ToString.Trim & " group by ob_vatid) as aa"
            End If
            If Not Wspolne_RALSAZA.sql_Select(myConnection, True, dtVatTowar, sqltxt, "Błąd ustawienia podsumowania VAT.") Then
                load_dane_fakt = False
                Exit Function
            End If
            ' For dok_typ 1, the document totals are replaced with the per-rate sums computed
            ' above.
            If Not jestex Then
                dokument.Rows(0).Item("dok_WartNetto") = dtVatTowar.Rows(0).Item("pds_WartNetto")
                dokument.Rows(0).Item("dok_WartVat") = dtVatTowar.Rows(0).Item("pds_WartVat")
                dokument.Rows(0).Item("dok_WartBrutto") = dtVatTowar.Rows(0).Item("pds_WartBrutto")
            Else
                ' Otherwise the stored totals are rescaled. Example: 1000.00 / 4.0 * 4.5 =
                ' 1125.00, rounded to 2 places.
                dokument.Rows(0).Item("dok_WartNetto") = Math.Round(dokument.Rows(0).Item("dok_WartNetto") / jkurs * wkurs, 2)
                dokument.Rows(0).Item("dok_WartVat") = Math.Round(dokument.Rows(0).Item("dok_WartVat") / jkurs * wkurs, 2)
                dokument.Rows(0).Item("dok_WartBrutto") = Math.Round(dokument.Rows(0).Item("dok_WartBrutto") / jkurs * wkurs, 2)

            End If
        End If
        ' With sprzcen, the totals in both dokument and dtwarwal are overwritten with sums of the
        ' vat rows. This replaces anything set in the wal step above, so the totals always agree
        ' with the VAT summary.
        If sprzcen Then
            suma_netto = 0 : suma_vat = 0 : suma_brutto = 0
            For Each wiersz In vat.Rows
                suma_netto = suma_netto + wiersz.Item("vt_wartnetto")
                suma_vat = suma_vat + wiersz.Item("vt_wartvat")
                suma_brutto = suma_brutto + wiersz.Item("vt_wartbrutto")
            Next
            dokument.Rows(0).Item("dok_WartNetto") = suma_netto
            dokument.Rows(0).Item("dok_WartVat") = suma_vat
            dokument.Rows(0).Item("dok_WartBrutto") = suma_brutto
            dtwarwal.Rows(0).Item("dok_WartNetto") = suma_netto
            dtwarwal.Rows(0).Item("dok_WartVat") = suma_vat
            dtwarwal.Rows(0).Item("dok_WartBrutto") = suma_brutto

        End If
        ' Both tables must contain rows. An empty VAT summary or an empty position list fails the
        ' whole load with the message about collective invoices with a correction, or one-off
        ' service positions.
        If vat.Rows.Count = 0 Or pozycje.Rows.Count = 0 Then
            blad("Błąd danych, prawdopodobnie została wystawiona faktura zbiorcza, a do niej korekta" & vbNewLine & "lub też jest pozycja z usługą jednorazową. Takie sytuacje nie są obsługiwane")
            load_dane_fakt = False
            Exit Function
        End If

        ' Success is reached only after every query has run and every row-count check has passed.
        load_dane_fakt = True
        Return True
    End Function
#End Region


End Class
