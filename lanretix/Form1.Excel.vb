' Exports the invoice selected in the grid dane to a new Excel workbook through Office interop,
' laid out as an internal invoice for an intra-Community acquisition. The click handler calls
' load_dane_fakt at rate "1.0", reads rate and currency data from fn_nrfw, then reloads the
' document with that rate and a flag saying whether the currency differs. It writes a fixed header
' in rows 1 to 19, one row per item of pozycje, a VAT summary from vat, totals from dtwarwal and
' optional currency notes. Every row address after row 19 is the string nlns returns, after linia
' and strona are reset. BlockInput(True) is called before filling, and BlockInput(False) on both
' the normal and the error path.
Imports System.Data.OleDb
Imports System.Data.Common
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sheet uses columns A to K: Lp, symbol, name, PKWiU, quantity, unit, net price, VAT rate,
    ''' VAT amount, net value, and K, which is merged with J on the header and item rows.
    ''' </summary>
    Private Sub bt_excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_excel.Click
        ' Guard: with no rows or no current cell, a tooltip saying no invoice is selected shows
        ' for 5000 ms at offset 50,150 on the form, and nothing is exported.
        If dane.Rows.Count = 0 Or dane.CurrentCellAddress.X = -1 Or dane.CurrentCellAddress.Y = -1 Then
            ToolTip1.Show("Nie zaznaczono" & vbCrLf & "żadnej faktury", Me, 50, 150, 5000)
            Exit Sub
        End If
        Dim nr_ids As Integer, rk_dokument As DataRow, nrf2 As Kurs, dolina As String, txt_slownie As String
        ' The first cell's formatted value is converted implicitly to Integer and is used as the
        ' document id for both loads below.
        nr_ids = dane.CurrentRow.Cells(0).FormattedValue
        Dim vatwal As Boolean, pokaz_pkwiu As Boolean, waluta As Boolean
        ' The first load uses rate "1.0" and no currency. Only when it returns True is fn_nrfw
        ' read, and only when nrf2.blad is False does the export go on. Any failure here ends the
        ' click silently.
        If load_dane_fakt(nr_ids, "1.0", False) Then
            nrf2 = fn_nrfw()
            If nrf2.blad = False Then
                ' waluta stays False when the current rate and currency match the originals, or
                ' when the originals are 1 and PLN. Example: org 4.30 EUR and current 4.30 EUR
                ' gives False; org 4.30 EUR and current 4.50 EUR gives True.
                If (nrf2.wt_kurs = nrf2.wt_kurs_org And nrf2.wt_waluta = nrf2.wt_waluta_org) Or (nrf2.wt_kurs_org = 1 And nrf2.wt_waluta_org = "PLN") Then
                    waluta = False
                Else
                    waluta = True
                End If
                ' The second load takes nrf2.wt_kursstr as the rate, and the rest of the method
                ' reads pozycje, dokument, vat, adres and dtwarwal after this call.
                If load_dane_fakt(nr_ids, nrf2.wt_kursstr, waluta) Then
                    pokaz_pkwiu = False
                    ' pokaz_pkwiu becomes True if any item has a PKWiU or SWW code. It decides whether
                    ' D is its own column or is merged with the name in C, in the header and on
                    ' every row.
                    For Each rk_dokument In pozycje.Rows
                        ' Either code being non-blank after Trim is enough for the column to be
                        ' shown.
                        If rk_dokument("tw_PKWiU").ToString.Trim.Length > 0 Or rk_dokument("tw_sww").ToString.Trim.Length > 0 Then
                            pokaz_pkwiu = True
                        End If
                    Next
                    Dim wyjatek As Boolean
                    ' wyjatek stays True until Excel has started, a workbook has been added and
                    ' input has been blocked. The Catch uses it to tell a launch failure from a
                    ' failure while the data is written.
                    Try
                        wyjatek = True
                        ' ApplicationClass starts a new Excel instance over COM, and Worksheets(1)
                        ' is the first sheet of the workbook just added.
                        Dim exexcel As Microsoft.Office.Interop.Excel.ApplicationClass = New Microsoft.Office.Interop.Excel.ApplicationClass
                        Dim arkusz1 As Microsoft.Office.Interop.Excel.Worksheet = exexcel.Workbooks.Add.Worksheets(1)
                        BlockInput(True)
                        wyjatek = False
                        ' A dok_typ of 1 gives vatwal False, and any other value gives True.
                        ' vatwal later hides zero rows and derives missing unit prices.
                        If dokument.Rows(0).Item("dok_typ") = 1 Then
                            vatwal = False
                        Else
                            vatwal = True
                        End If
                        ' Excel is made visible before the cells are filled, so the sheet is built
                        ' in view.
                        exexcel.Visible = True
                        ' FitToPagesWide and FitToPagesTall only take effect while Zoom is False,
                        ' which squeezes the printout onto one page.
                        arkusz1.PageSetup.FitToPagesWide = 1
                        arkusz1.PageSetup.FitToPagesTall = 1
                        arkusz1.PageSetup.Zoom = False
                        arkusz1.PageSetup.LeftMargin = 0.5
                        arkusz1.PageSetup.RightMargin = 0.5
                        arkusz1.PageSetup.TopMargin = 1
                        arkusz1.PageSetup.BottomMargin = 1
                        arkusz1.Range("A1").EntireColumn.ColumnWidth = 3  'Lp.
                        arkusz1.Range("B1").EntireColumn.ColumnWidth = 13  'Nr
                        arkusz1.Range("C1").EntireColumn.ColumnWidth = 27  'Nazwa
                        arkusz1.Range("D1").EntireColumn.ColumnWidth = 11  'PKWiU
                        arkusz1.Range("E1").EntireColumn.ColumnWidth = 8  'Ilosc
                        arkusz1.Range("F1").EntireColumn.ColumnWidth = 3.4  'JM
                        arkusz1.Range("G1").EntireColumn.ColumnWidth = 9  'Cena netto
                        arkusz1.Range("H1").EntireColumn.ColumnWidth = 4.3  'Vat%
                        arkusz1.Range("I1").EntireColumn.ColumnWidth = 8  'Vat
                        arkusz1.Range("J1").EntireColumn.ColumnWidth = 6.3  'Wartosc netto
                        arkusz1.Range("K1").EntireColumn.ColumnWidth = 3  'przecinki
                        ' The white fill and the font reset cover only rows 1 to 65. Rows that
                        ' nlns places lower keep Excel's defaults.
                        arkusz1.Range("A1:K65").Interior.ColorIndex = 2
                        arkusz1.Range("A1:K65").Font.Bold = False
                        arkusz1.Range("A1:K65").Font.Size = 10
                        ' A1:E7 becomes one block for the header text. Removing vbCr leaves bare
                        ' line feeds, which Excel shows as line breaks in a cell.
                        arkusz1.Range("A1:E7").Merge()
                        arkusz1.Range("A1").Value = tx_naglowek_txt.Replace(vbCr, "")
                        ' The right-hand block alternates grey label rows (1, 3, 5, 7) with merged
                        ' value rows (2, 4, 6, 8), and each spans H to K.
                        arkusz1.Range("H1:K1").Interior.ColorIndex = 15
                        arkusz1.Range("H1:K1").Merge()
                        arkusz1.Range("H1:K6").HorizontalAlignment = -4108
                        arkusz1.Range("H1").Value = "Miejsce wystawienia:"
                        arkusz1.Range("H2:K2").Merge()
                        arkusz1.Range("H2").Value = tx_miasto.Trim
                        arkusz1.Range("H3:K3").Interior.ColorIndex = 15
                        arkusz1.Range("H3:K3").Merge()
                        arkusz1.Range("H3").Value = "Data sprzedaży:"
                        arkusz1.Range("H4:K4").Merge()
                        arkusz1.Range("H4").Value = dokument.Rows(0).Item("dok_DataMag")
                        arkusz1.Range("H5:K5").Interior.ColorIndex = 15
                        arkusz1.Range("H5:K5").Merge()
                        arkusz1.Range("H5").Value = "Data wystawienia:"
                        arkusz1.Range("H6:K6").Merge()
                        arkusz1.Range("H6").Value = dokument.Rows(0).Item("dok_datawyst")
                        arkusz1.Range("H7:K7").Merge()
                        arkusz1.Range("H7:K7").Interior.ColorIndex = 15
                        arkusz1.Range("H7").Value = "Data otrzymania:"
                        arkusz1.Range("H8:K8").Merge()
                        arkusz1.Range("H8").Value = dokument.Rows(0).Item("dok_dataotrzym")
                        arkusz1.Range("H1:K8").HorizontalAlignment = -4108
                        arkusz1.Range("B9:J9").Merge()
                        arkusz1.Range("B9").HorizontalAlignment = -4108
                        arkusz1.Range("B9").Font.Bold = True
                        arkusz1.Range("B10:J10").Merge()
                        arkusz1.Range("B10").HorizontalAlignment = -4108
                        arkusz1.Range("B10:J10").Merge()
                        ' The title joins dok_tytul, a fixed phrase marking an internal invoice
                        ' for intra-Community acquisition, and the number in nrf2.nrf.
                        arkusz1.Range("B9").Value = dokument.Rows(0).Item("dok_tytul") + " wewnętrzna z tytułu nabycia wewnątrzwspólnotowego: " + nrf2.nrf
                        ' With no subtitle, row 10 holds the supplier's document number. Otherwise
                        ' the subtitle takes row 10, and B11:J11 is merged only in that branch to
                        ' hold the supplier number. Rows 12 to 17 are the same in both cases.
                        If dokument.Rows(0).Item("dok_podtytul").ToString.Trim.Length = 0 Then
                            arkusz1.Range("B10").Value = "Dokument dostawcy: " + dokument.Rows(0).Item("dok_NrPelnyOryg")
                        Else
                            arkusz1.Range("B11:J11").Merge()
                            arkusz1.Range("B11").HorizontalAlignment = -4108
                            arkusz1.Range("B10").Value = dokument.Rows(0).Item("dok_podtytul").ToString.Trim
                            arkusz1.Range("B11").Value = "Dokument dostawcy: " & dokument.Rows(0).Item("dok_NrPelnyOryg").ToString.Trim
                        End If
                        arkusz1.Range("B12:C12").Merge()
                        ' B13:C14 is a two-row wrapped cell, so long names have room.
                        arkusz1.Range("B13:C14").Merge()
                        arkusz1.Range("B13").WrapText = True
                        arkusz1.Range("B15:C15").Merge()
                        arkusz1.Range("B16:C16").Merge()
                        arkusz1.Range("B17:C17").Merge()
                        arkusz1.Range("B12").Interior.ColorIndex = 15
                        arkusz1.Range("B12").HorizontalAlignment = -4108
                        ' When sprzpdm is True, the seller block takes the same tx_ fields as the
                        ' buyer block below, so both blocks show the same party. Otherwise it
                        ' reads row 0 of adres, which must then hold at least one row, or the
                        ' Catch reports a data transfer error.
                        If sprzpdm = True Then
                            arkusz1.Range("B12").Value = "Sprzedawca:"
                            arkusz1.Range("B13").Value = tx_nazwa.Trim.Replace(vbCr, "")
                            arkusz1.Range("B15").Value = tx_ulica.Trim.Replace(vbCr, "")
                            arkusz1.Range("B16").Value = tx_kod.Trim & " " & tx_miasto.Trim
                            arkusz1.Range("B17").Value = "NIP: " & tx_nip.Trim
                        Else
                            arkusz1.Range("B12").Value = "Sprzedawca:"
                            arkusz1.Range("B13").Value = adres.Rows(0).Item("adrh_NazwaPelna").ToString.Replace(vbCr, "")
                            arkusz1.Range("B15").Value = adres.Rows(0).Item("adrh_adres").ToString.Trim
                            arkusz1.Range("B16").Value = adres.Rows(0).Item("adrh_kod").ToString.Trim & " " & adres.Rows(0).Item("adrh_miejscowosc").ToString.Trim
                            arkusz1.Range("B17").Value = "NIP: " & adres.Rows(0).Item("adrh_nip").ToString.Trim
                        End If
                        ' The buyer block mirrors the seller block in columns E to J: a grey
                        ' label, a two-row wrapped name, street, postcode and city, then NIP.
                        arkusz1.Range("E12:J12").Merge()
                        arkusz1.Range("E13:J14").Merge()
                        arkusz1.Range("E15:J15").Merge()
                        arkusz1.Range("E16:J16").Merge()
                        arkusz1.Range("E17:J17").Merge()
                        arkusz1.Range("E13").WrapText = True
                        arkusz1.Range("E12").Interior.ColorIndex = 15
                        arkusz1.Range("E12").HorizontalAlignment = -4108
                        arkusz1.Range("E12").Value = "Nabywca:"
                        arkusz1.Range("E13").Value = tx_nazwa.Trim.Replace(vbCr, "")
                        arkusz1.Range("E15").Value = tx_ulica.Trim.Replace(vbCr, "")
                        arkusz1.Range("E16").Value = tx_kod.Trim & " " & tx_miasto.Trim
                        arkusz1.Range("E17").Value = "NIP: " & tx_nip.Trim
                        ' Header row 19 gets a thin top edge (Borders 8, weight 2) and a medium
                        ' bottom edge (Borders 9, weight -4138). It also gets outer left and right
                        ' lines and inner vertical lines (Borders 7, 10, 11), with J and K merged
                        ' to match the item rows.
                        arkusz1.Range("J19:K19").Merge()
                        arkusz1.Range("A19:K19").Borders(8).Weight = 2
                        arkusz1.Range("A19:K19").Borders(9).Weight = -4138
                        arkusz1.Range("A19:K19").Interior.ColorIndex = 15
                        arkusz1.Range("A19:K19").HorizontalAlignment = -4108
                        arkusz1.Range("A19").Borders(7).LineStyle = 1
                        arkusz1.Range("K19").Borders(10).LineStyle = 1
                        arkusz1.Range("A19:K19").Borders(11).LineStyle = 1
                        arkusz1.Range("A19").Value = "Lp"
                        arkusz1.Range("B19").Value = "Symbol"
                        arkusz1.Range("C19").Value = "Nazwa"
                        If pokaz_pkwiu = True Then
                            arkusz1.Range("D19").Value = "PKWiU"
                        Else
                            arkusz1.Range("C19:D19").Merge()
                        End If
                        arkusz1.Range("E19").Value = "Ilość"
                        arkusz1.Range("F19").Value = "j.m."
                        arkusz1.Range("G19").Value = "Cena netto"
                        arkusz1.Range("H19").Value = "Vat%"
                        arkusz1.Range("I19").Value = "VAT"
                        arkusz1.Range("J19").Value = "Wart.netto"
                        Dim lp As Integer
                        ' linia and strona are not declared in this method. They are reset here,
                        ' before the first nlns call, so each export starts from the header row.
                        linia = 19
                        strona = 1
                        lp = 0
                        For Each rk_dokument In pozycje.Rows
                            'pozycja inf, inf sl, naglowek, opis
                            If Not ((vatwal = True And rk_dokument("ob_ilosc") = 0 And rk_dokument("ob_cenanetto") = 0)) Then
                                ' dolina is the row number as a string and is joined into every
                                ' cell address of this item.
                                dolina = nlns(arkusz1, 1)
                                ' lp counts printed rows only, so skipped items leave no gap.
                                ' Example: with three items and the second hidden, the rows are
                                ' numbered 1 and 2.
                                lp = lp + 1
                                arkusz1.Range("J" & dolina & ":K" & dolina).Merge()
                                arkusz1.Range("A" & dolina & ":K" & dolina).Borders(9).Weight = 2
                                arkusz1.Range("A" & dolina & ":K" & dolina).Font.Size = 8
                                arkusz1.Range("A" & dolina).HorizontalAlignment = -4108
                                arkusz1.Range("B" & dolina & ":D" & dolina).HorizontalAlignment = -4131
                                ' -4152 right-aligns the numeric columns E to J. F and H are then
                                ' centred again on the next lines.
                                arkusz1.Range("E" & dolina & ":J" & dolina).HorizontalAlignment = -4152
                                arkusz1.Range("F" & dolina).HorizontalAlignment = -4108
                                arkusz1.Range("H" & dolina).HorizontalAlignment = -4108
                                arkusz1.Range("A" & dolina).Borders(7).LineStyle = 1
                                arkusz1.Range("K" & dolina).Borders(10).LineStyle = 1
                                arkusz1.Range("A" & dolina & ":K" & dolina).Borders(11).LineStyle = 1
                                arkusz1.Range("A" & dolina).Value = lp.ToString.Trim
                                arkusz1.Range("B" & dolina).Value = rk_dokument("tw_symbol").ToString.Trim
                                If demo = False Then
                                    arkusz1.Range("C" & dolina).Value = rk_dokument("tw_nazwa").ToString.Trim
                                Else
                                    ' In demo mode only the first 15 characters of the name are
                                    ' kept. Example: "Kabel miedziany 3x2,5" becomes "WERSJA DEMO
                                    ' *Kabel miedziany* DEMO". IIf uses the full length for
                                    ' shorter names, so Substring never runs past the end.
                                    arkusz1.Range("C" & dolina).Value = "WERSJA DEMO *" & rk_dokument("tw_nazwa").ToString.Trim.Substring(0, IIf(rk_dokument("tw_nazwa").ToString.Trim.Length > 15, 15, rk_dokument("tw_nazwa").ToString.Trim.Length)) & "* DEMO"
                                End If
                                If pokaz_pkwiu = True Then
                                    ' PKWiU wins over SWW when both are filled.
                                    If rk_dokument("tw_PKWiU").ToString.Trim.Length = 0 Then
                                        arkusz1.Range("D" & dolina).Value = rk_dokument("tw_sww").ToString.Trim
                                    Else
                                        arkusz1.Range("D" & dolina).Value = rk_dokument("tw_pkwiu").ToString.Trim
                                    End If
                                    ' With both codes empty, D gets a "." in white font. The cell
                                    ' is then not empty, so Excel does not spill a long name from
                                    ' C into it, yet it prints as blank on the white fill.
                                    If rk_dokument("tw_PKWiU").ToString.Trim.Length = 0 And rk_dokument("tw_sww").ToString.Trim.Length = 0 Then
                                        arkusz1.Range("D" & dolina).Value = "."
                                        arkusz1.Range("D" & dolina).Font.ColorIndex = 2
                                    End If
                                    arkusz1.Range("D" & dolina).HorizontalAlignment = -4108
                                Else
                                    arkusz1.Range("C" & dolina & ":D" & dolina).Merge()
                                End If
                                ' Quantity, VAT and net value are multiplied by ob_znak, but the
                                ' unit price is not. Example: quantity 2 with sign -1 shows
                                ' -2.000.
                                arkusz1.Range("E" & dolina).Value = rk_dokument("ob_ilosc") * rk_dokument("ob_znak")
                                arkusz1.Range("E" & dolina).NumberFormat = "#####0.000"
                                arkusz1.Range("F" & dolina).Value = rk_dokument("ob_jm")
                                ' When the net price is zero but the net value is not, the price
                                ' is derived as value divided by quantity, rounded to 2 places.
                                ' Example: 100.00 / 3 gives 33.33. The skip rule above guarantees
                                ' the quantity is non-zero here.
                                If vatwal = True And rk_dokument("ob_Cenanetto") = 0 And rk_dokument("ob_WartNetto") <> 0 Then '29.09.09  Wartosc zeby sie zgadzala
                                    arkusz1.Range("G" & dolina).Value = Math.Round(rk_dokument("ob_WartNetto") / rk_dokument("ob_ilosc"), 2)
                                ElseIf demo = False Then
                                    arkusz1.Range("G" & dolina).Value = rk_dokument("ob_Cenanetto")
                                Else
                                    arkusz1.Range("G" & dolina).Value = "Demo"
                                End If
                                ' The spaces in the format are literal group separators, so
                                ' 1234567.5 is shown with spaces between the thousands groups.
                                arkusz1.Range("G" & dolina).NumberFormat = "# ### ### ##0.00"
                                arkusz1.Range("H" & dolina).Value = rk_dokument("vat_symbol")
                                If demo = False Then
                                    arkusz1.Range("I" & dolina).Value = rk_dokument("ob_WartVat") * rk_dokument("ob_znak")
                                Else
                                    arkusz1.Range("I" & dolina).Value = "Demo"
                                End If
                                arkusz1.Range("I" & dolina).NumberFormat = "# ### ### ##0.00"
                                If demo = False Then
                                    arkusz1.Range("J" & dolina).Value = rk_dokument("ob_WartNetto") * rk_dokument("ob_znak")
                                Else
                                    arkusz1.Range("J" & dolina).Value = "Demo"
                                End If
                                arkusz1.Range("J" & dolina).NumberFormat = "# ### ### ##0.00"
                                ' Each printed row gets its own thin top edge only once linia is
                                ' past 21.
                                If linia > 21 Then
                                    arkusz1.Range("A" & dolina & ":K" & dolina).Borders(8).Weight = 2
                                End If
                            End If
                        Next

                        linia = linia + 1
                        ' The count passed equals the rows this summary can take: the heading, one
                        ' row per VAT rate, and the "Razem" line. Example: two rates give 4.
                        dolina = nlns(arkusz1, CShort(vat.Rows.Count + 2))
                        arkusz1.Range("C" & dolina & ":I" & dolina).HorizontalAlignment = -4108
                        arkusz1.Range("D" & dolina & ":E" & dolina).Merge()
                        arkusz1.Range("F" & dolina & ":G" & dolina).Merge()
                        arkusz1.Range("H" & dolina & ":I" & dolina).Merge()
                        arkusz1.Range("C" & dolina).Borders(7).Weight = 2
                        arkusz1.Range("I" & dolina).Borders(10).Weight = 2
                        arkusz1.Range("C" & dolina & ":I" & dolina).Borders(9).Weight = 2
                        arkusz1.Range("C" & dolina & ":I" & dolina).Borders(11).Weight = 2
                        arkusz1.Range("C" & dolina & ":I" & dolina).Borders(8).Weight = 2
                        arkusz1.Range("C" & dolina & ":I" & dolina).Interior.ColorIndex = 15
                        arkusz1.Range("C" & dolina).Value = "według stawki VAT"
                        arkusz1.Range("D" & dolina).Value = "wartość netto"
                        arkusz1.Range("F" & dolina).Value = "kwota VAT"
                        arkusz1.Range("H" & dolina).Value = "wartość brutto"
                        For Each rk_dokument In vat.Rows
                            ' A rate row is hidden only when vatwal is True and its net, VAT and
                            ' gross values are all zero.
                            If Not ((vatwal = True And rk_dokument("vt_wartnetto") = 0) And rk_dokument("vt_wartvat") = 0 And rk_dokument("vt_wartbrutto") = 0) Then
                                dolina = nlns(arkusz1, 1)
                                arkusz1.Range("C" & dolina).HorizontalAlignment = -4131
                                arkusz1.Range("D" & dolina & ":I" & dolina).HorizontalAlignment = -4152
                                arkusz1.Range("C" & dolina & ":I" & dolina).Font.Size = 8
                                arkusz1.Range("D" & dolina & ":E" & dolina).Merge()
                                arkusz1.Range("F" & dolina & ":G" & dolina).Merge()
                                arkusz1.Range("H" & dolina & ":I" & dolina).Merge()
                                arkusz1.Range("C" & dolina).Borders(7).Weight = 2
                                arkusz1.Range("I" & dolina).Borders(10).Weight = 2
                                arkusz1.Range("C" & dolina & ":I" & dolina).Borders(9).Weight = 2
                                arkusz1.Range("C" & dolina & ":I" & dolina).Borders(11).Weight = 2
                                arkusz1.Range("C" & dolina & ":I" & dolina).Borders(8).Weight = 2
                                arkusz1.Range("C" & dolina).Value = rk_dokument("vat_nazwa").ToString.Trim
                                arkusz1.Range("D" & dolina).Value = rk_dokument("vt_wartnetto")
                                arkusz1.Range("F" & dolina).Value = rk_dokument("vt_wartvat")
                                arkusz1.Range("H" & dolina).Value = rk_dokument("vt_wartbrutto")
                                arkusz1.Range("D" & dolina & ":I" & dolina).NumberFormat = "### ### ### ##0.00"
                            End If
                        Next
                        dolina = nlns(arkusz1, 1)
                        arkusz1.Range("D" & dolina & ":E" & dolina).Merge()
                        arkusz1.Range("F" & dolina & ":G" & dolina).Merge()
                        arkusz1.Range("H" & dolina & ":I" & dolina).Merge()
                        arkusz1.Range("D" & dolina & ":I" & dolina).Font.Size = 8
                        arkusz1.Range("C" & dolina & ":I" & dolina).HorizontalAlignment = -4152
                        arkusz1.Range("D" & dolina & ":I" & dolina).NumberFormat = "### ### ### ##0.00"
                        arkusz1.Range("C" & dolina).Value = "Razem:"
                        ' The totals are read from row 0 of dtwarwal and are not summed from the
                        ' rows printed above.
                        arkusz1.Range("D" & dolina).Value = dtwarwal.Rows(0).Item("dok_WartNetto")
                        arkusz1.Range("F" & dolina).Value = dtwarwal.Rows(0).Item("dok_WartVat")
                        arkusz1.Range("H" & dolina).Value = dtwarwal.Rows(0).Item("dok_WartBrutto")
                        linia = linia + 1
                        dolina = nlns(arkusz1, 3)
                        ' The gross total line is bold, size 11 and grey, with its label in D:E
                        ' and the amount in H:I.
                        arkusz1.Range("D" & dolina & ":I" & dolina).Font.Size = 11
                        arkusz1.Range("D" & dolina & ":I" & dolina).Font.Bold = True
                        arkusz1.Range("D" & dolina & ":I" & dolina).Interior.ColorIndex = 15
                        arkusz1.Range("D" & dolina & ":E" & dolina).Merge()
                        arkusz1.Range("H" & dolina & ":I" & dolina).Merge()
                        arkusz1.Range("D" & dolina).Value = "Razem brutto:"
                        arkusz1.Range("H" & dolina).Value = dtwarwal.Rows(0).Item("dok_WartBrutto")
                        arkusz1.Range("H" & dolina).NumberFormat = "### ### ### ##0.00"
                        dolina = nlns(arkusz1, 1)
                        arkusz1.Range("D" & dolina).Value = "Słownie:"
                        arkusz1.Range("D" & dolina).Font.Bold = True
                        arkusz1.Range("D" & dolina).HorizontalAlignment = -4131
                        ' Slownie is given the gross total with "PLN" and "gr". A result longer
                        ' than 60 characters after Trim drops to size 8, so it fits the merged
                        ' cell.
                        txt_slownie = Slownie(dtwarwal.Rows(0).Item("dok_WartBrutto"), False, True, "PLN", "gr")
                        If txt_slownie.Trim.Length > 60 Then
                            arkusz1.Range("E" & dolina).Font.Size = 8
                        Else
                            arkusz1.Range("E" & dolina).Font.Size = 10
                        End If
                        ' The merged wrapping area runs from row dolina down to row linia + 1, so
                        ' its height follows the current value of linia.
                        arkusz1.Range("E" & dolina & ":I" & (linia + 1).ToString.Trim).Merge()
                        arkusz1.Range("E" & dolina).WrapText = True
                        arkusz1.Range("E" & dolina).Value = txt_slownie
                        ' The notes appear when the current rate is not 1 or the currency is not
                        ' PLN. This tests wt_kurs and wt_waluta, not the _org fields used for
                        ' waluta.
                        If nrf2.wt_kurs <> 1 Or nrf2.wt_waluta <> "PLN" Then
                            linia = linia + 2
                            dolina = nlns(arkusz1, 1)
                            arkusz1.Range("B" & dolina & ":J" & dolina).Merge()
                            ' The text format "@" keeps Excel from reading the note as a number or
                            ' a date.
                            arkusz1.Range("B" & dolina & ":J" & dolina).NumberFormat = "@"
                            arkusz1.Range("B" & dolina).HorizontalAlignment = -4131
                            arkusz1.Range("B" & dolina).Font.Size = 10
                            ' The date and the bank are appended only when they are non-blank
                            ' after Trim.
                            arkusz1.Range("B" & dolina).Value = "UWAGI: Dokument wystawiono przy kursie 1 " & nrf2.wt_waluta & " = " & nrf2.wt_kursstr & " PLN" + IIf(nrf2.data.Trim.Length > 0, " z dnia: " & nrf2.data, "") + IIf(nrf2.bank.Trim.Length > 0, "   Bank: " & nrf2.bank, "")
                            dolina = nlns(arkusz1, 1)
                            arkusz1.Range("B" & dolina & ":J" & dolina).Merge()
                            arkusz1.Range("B" & dolina & ":J" & dolina).NumberFormat = "@"
                            arkusz1.Range("B" & dolina).HorizontalAlignment = -4131
                            arkusz1.Range("B" & dolina).Font.Size = 10
                            Dim wartosc_waluta As Double
                            ' The currency value is the net total divided by the current rate.
                            ' Example: -430.00 / 4.30 gives -100.
                            wartosc_waluta = dtwarwal.Rows(0).Item("dok_Wartnetto") / nrf2.wt_kurs
                            ' The magnitude is formatted and trimmed of leading blanks from the
                            ' literal spaces, then the sign is prefixed, so it sits against the
                            ' digits: "-100.00".
                            txt_slownie = IIf(wartosc_waluta >= 0, "", "-") + Math.Abs(wartosc_waluta).ToString("### ### ### ##0.00").Trim
                            ' The table reference is appended only when nrf2.tbl is non-blank.
                            arkusz1.Range("B" & dolina).Value = "             Wartość dokumentu oryginalnego w walucie: " & txt_slownie & " " & nrf2.wt_waluta + IIf(nrf2.tbl.Trim.Length > 0, "         Tabela: " & nrf2.tbl, "")
                        End If
                        linia = linia + 1
                        dolina = nlns(arkusz1, 2)
                        arkusz1.Range("B" & dolina & ":C" & dolina).Merge()
                        arkusz1.Range("B" & dolina).HorizontalAlignment = -4108
                        arkusz1.Range("B" & dolina).Font.Size = 10
                        arkusz1.Range("B" & dolina).Value = "Podpis osoby upoważnionej"
                        ' Borders(9) with weight 4 draws a thick bottom edge under the merged B:C
                        ' cell as the signature line.
                        arkusz1.Range("B" & dolina & ":C" & dolina).Borders(9).Weight = 4
                        ' Input is released here on success and in the Catch on failure, so either
                        ' exit calls BlockInput(False).
                        BlockInput(False)
                    Catch ex As Exception
                        BlockInput(False)
                        ' A True wyjatek means the failure came before or at the start of Excel,
                        ' which gives the installation message. Later failures give the transfer
                        ' message. Both include the full ex.ToString text.
                        If wyjatek = True Then
                            MsgBox("Błąd uruchamiania Excela. Może to być spowodowane brakiem zainstalowanego Excela" & vbCr & "lub jego nieodpowiednią wersją. Obsługiwane wersje to:" & vbCr & "Excel XP/2003/2007. Program nie działa z OpenOffice." & vbCr & vbCr & vbCr & "Opis błędu: " & ex.ToString)
                        Else
                            MsgBox("Błąd przenoszenia danych do Excel. Opis błędu: " & ex.ToString)
                        End If
                    End Try
                End If
            End If
        End If
    End Sub

End Class
