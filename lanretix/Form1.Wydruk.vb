' Prints one document page by page from the PrintPage event: a header with dates and the two
' parties, a table of item rows, a VAT summary by rate, and a footer with the gross total in
' figures and words. The form fields linia (stage 1 to 4), lpp (row index) and count (current
' line) keep their values between calls, so each call resumes the stage where the last page
' stopped. When nlp returns 4, the handler treats it as a page break: it sets HasMorePages and
' returns. After the footer it calls lastpage and sets linia back to 1, so the next print job
' starts again with the header.
Imports System.IO

Partial Public Class Form1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each vertical position is y + count * intFontHeight, so count is a line index and not a
    ''' pixel offset. Column positions come from the pozycja and vtr tables built at the start of
    ''' every call. Because linia is a field, a later page skips straight to the stage that was
    ''' still running.
    ''' </summary>
    Protected Sub ThePrintDocument_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs) Handles ThePrintDocument.PrintPage

        Dim linetop As Single = 0

        ' i serves as the column index while drawing and also briefly holds a saved line number
        ' across nlp calls; j holds each amount as a Double before formatting.
        Dim i As Integer
        Dim j As Double

        ' The Font(String, Single, FontStyle) overload also measures in points, so TheFont and
        ' TheFontB are the same size. These objects are created on every page and released by
        ' zwolnij.
        Dim TheFont As New System.Drawing.Font("Arial", 10, GraphicsUnit.Point)
        Dim TheFontB As New System.Drawing.Font("Arial", 10, FontStyle.Bold)
        Dim fs8 As New System.Drawing.Font("Arial", 8, GraphicsUnit.Point)
        Dim fs9 As New System.Drawing.Font("Arial", 9, GraphicsUnit.Point)
        Dim fs9b As New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim fs11 As New System.Drawing.Font("Arial", 11, GraphicsUnit.Point)
        Dim fs11b As New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        Dim FontTitle As New System.Drawing.Font("Arial", 26, FontStyle.Bold)


        Dim intFontHeight As Short = CType(TheFont.GetHeight(ev.Graphics), Short)
        Dim intFontTitleHeight As Short = CType(FontTitle.GetHeight(ev.Graphics), Short)
        Dim FontColor As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim FontBack As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.LightGray)
        ' Frees this page's fonts and brushes; called wherever the handler returns.
        Dim zwolnij As Action = Sub()
                                    For Each czcionka As Font In {TheFont, TheFontB, fs8, fs9, fs9b, fs11, fs11b, FontTitle}
                                        czcionka.Dispose()
                                    Next
                                    FontColor.Dispose() : FontBack.Dispose()
                                End Sub

        '---------------------------------
        Dim st As String
        Dim z1 As String
        Dim sr As StringReader
        Dim row As DataRow
        Dim st_slownie As String
        Dim pokaz_pkwiu As Boolean
        ' Only indexes 1 to 11 of pozycja and 1 to 4 of vtr are filled. In each entry, ngl is the
        ' header text, sod the left edge and size the width. Drawing reads sod and size.
        Dim pozycja(11) As faktura
        Dim vtr(4) As faktura
        Dim szerokosc, wysokosc As Integer
        Dim lewy, prawy As Integer
        Dim c1 As Integer
        Dim x, y As Single
        Dim idDokumentu As Integer
        Dim tmp As Integer

        ' Mono leaves PrintableArea empty; the page's bounds stand in for it there.
        Dim obszar As RectangleF = If(ev.PageSettings.PrintableArea.IsEmpty, ev.PageBounds, ev.PageSettings.PrintableArea)
        ' Both sizes keep a 40-unit margin off the printable area, and every right-hand element is
        ' placed relative to szerokosc.
        szerokosc = CInt(obszar.Width - 40)
        wysokosc = CInt(obszar.Height - 40)

        ' On a page 750 units wide or less, every column moves 10 left (c1) and the last column
        ' narrows by 4 (tmp). For example, a width of 780 gives szerokosc 740, so c1 is 10 and tmp
        ' is 4: the Lp. column starts at 0 and the table frame is 776 wide.
        If szerokosc > 750 Then c1 = 0 Else c1 = 10
        If szerokosc > 750 Then tmp = 0 Else tmp = 4
        ' The VAT summary columns cover 141 to 717, the same span as the 576-wide frame drawn
        ' around them in stage 3. Each edge lines up with an item column edge (360, 515, 617).
        vtr(1).ngl = "według stawki VAT"
        vtr(1).size = 218
        vtr(1).sod = CShort(141 - c1)
        vtr(1).sdo = CShort(359 - c1)

        vtr(2).ngl = "wartość netto"
        vtr(2).size = 153
        vtr(2).sod = CShort(360 - c1)
        vtr(2).sdo = CShort(514 - c1)

        vtr(3).ngl = "kwota VAT"
        vtr(3).size = 100
        vtr(3).sod = CShort(515 - c1)
        vtr(3).sdo = CShort(616 - c1)

        vtr(4).ngl = "wartość brutto"
        vtr(4).size = 99
        vtr(4).sod = CShort(617 - c1)
        vtr(4).sdo = CShort(717 - c1)


        ' The item columns run from 10 to about 793. Their edges match the 780 - tmp wide header
        ' and row frames.
        pozycja(1).ngl = "Lp."
        pozycja(1).size = 23
        pozycja(1).sod = CShort(10 - c1)
        pozycja(1).sdo = CShort(33 - c1)

        ' When oknip equals this literal, Symbol widens to 146 and Nazwa starts at 181 instead of
        ' 141. Both layouts end Nazwa at 359, so the columns to the right stay where they are.
        If oknip = "123-456-78-90" Then
            pozycja(2).ngl = "Symbol"
            pozycja(2).size = 146
            pozycja(2).sod = CShort(34 - c1)
            pozycja(2).sdo = CShort(180 - c1)

            pozycja(3).ngl = "Nazwa"
            pozycja(3).size = 178
            pozycja(3).sod = CShort(181 - c1)
            pozycja(3).sdo = CShort(359 - c1)

            ' pozycja(11) is the name column merged with the PKWiU column, used when pokaz_pkwiu
            ' is False. Its width always reaches 448, the PKWiU right edge: 267 from 181, or 307
            ' from 141.
            pozycja(11).ngl = "Nazwa"
            pozycja(11).size = 267
            pozycja(11).sod = CShort(181 - c1)
            pozycja(11).sdo = CShort(448 - c1)
        Else
            pozycja(2).ngl = "Symbol"
            pozycja(2).size = 106
            pozycja(2).sod = CShort(34 - c1)
            pozycja(2).sdo = CShort(140 - c1)

            pozycja(3).ngl = "Nazwa"
            pozycja(3).size = 218
            pozycja(3).sod = CShort(141 - c1)
            pozycja(3).sdo = CShort(359 - c1)

            pozycja(11).ngl = "Nazwa"
            pozycja(11).size = 267 + 40
            pozycja(11).sod = CShort(141 - c1)
            pozycja(11).sdo = CShort(448 - c1)
        End If

        ' PKWiU occupies 360 to 448. This is the span that pozycja(11) absorbs when the column is
        ' hidden.
        pozycja(4).ngl = "PKWiU"
        pozycja(4).size = 88
        pozycja(4).sod = CShort(360 - c1)
        pozycja(4).sdo = CShort(448 - c1)

        pozycja(5).ngl = "Ilość"
        pozycja(5).size = 65
        pozycja(5).sod = CShort(449 - c1)
        pozycja(5).sdo = CShort(514 - c1)

        pozycja(6).ngl = "j.m."
        pozycja(6).size = 28
        pozycja(6).sod = CShort(515 - c1)
        pozycja(6).sdo = CShort(543 - c1)

        pozycja(7).ngl = "Cena netto"
        pozycja(7).size = 72
        pozycja(7).sod = CShort(544 - c1)
        pozycja(7).sdo = CShort(616 - c1)

        pozycja(8).ngl = "Vat%"
        pozycja(8).size = 35
        pozycja(8).sod = CShort(617 - c1)
        pozycja(8).sdo = CShort(652 - c1)

        pozycja(9).ngl = "VAT"
        pozycja(9).size = 64
        pozycja(9).sod = CShort(653 - c1)
        pozycja(9).sdo = CShort(717 - c1)

        pozycja(10).ngl = "Wart.netto"
        ' The last column shrinks by tmp, so on narrow pages its right edge ends at 793 - 10 - 4 =
        ' 779.
        pozycja(10).size = CShort(72 - tmp)
        pozycja(10).sod = CShort(718 - c1)
        pozycja(10).sdo = CShort(793 - c1 - tmp)

        ' The PKWiU column is shown for the whole document if any single row has a non-blank
        ' tw_PKWiU or tw_sww. Rows without a code then leave the cell empty.
        pokaz_pkwiu = False

        ' This line needs dane to have a current row whose first cell formats as an integer.
        idDokumentu = CInt(dane.CurrentRow.Cells(0).FormattedValue)

        For Each row In pozycje.Rows
            If row("tw_PKWiU").ToString.Trim.Length > 0 Or row("tw_sww").ToString.Trim.Length > 0 Then
                pokaz_pkwiu = True
            End If
        Next

        Dim graj As Boolean
        ' graj is False only for dok_typ 1. When it is True, item rows with zero quantity and zero
        ' net price are skipped, VAT rows with all three amounts zero are skipped, and a zero net
        ' price is derived from the net value.
        If dokument.Rows(0)("dok_typ") = 1 Then
            graj = False
        Else
            graj = True
        End If

        x = 20
        y = 20

        ev.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        ' Stage 1 runs once per print job, on the first page. It ends by switching to stage 2 on
        ' the same page.
        If linia = 1 Then

            Dim srNaglowek As New StringReader(tx_naglowek_txt)
            count = 0
            ' countstr holds the usable page height: wysokosc less two lines of the 10 pt font.
            countstr = CInt(wysokosc - 2 * TheFont.GetHeight(ev.Graphics))
            st = srNaglowek.ReadLine()

            ' ReadLine gives Nothing at the end of the text. VB's = and <> treat Nothing and "" as
            ' equal, so IsNot is used: a blank line is drawn as an empty line and the text after
            ' it follows. The same holds for every ReadLine loop below.
            While st IsNot Nothing
                linetop = y + count * intFontHeight
                count += 1
                ev.Graphics.DrawString(st, TheFont, FontColor, x, linetop, New StringFormat)
                st = srNaglowek.ReadLine()
            End While

            'Miejsce wystawienia
            lewy = szerokosc - 220

            count = 0
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(lewy, CInt(y + count * intFontHeight), 220, intFontHeight))
            st = "Miejsce wystawienia:"
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            count = 1
            st = tx_miasto.Trim
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            'Data sprzedazy
            count = 2
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(lewy, CInt(y + count * intFontHeight), 220, intFontHeight))
            st = "Data sprzedaży:"
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            count = 3
            st = dokument.Rows(0)("dok_DataMag")
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            'Data wystawienia
            count = 4
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(lewy, CInt(y + count * intFontHeight), 220, intFontHeight))
            st = "Data wystawienia:"
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            count = 5
            st = dokument.Rows(0)("dok_datawyst")
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            'Data otrzymania
            count = 6
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(lewy, CInt(y + count * intFontHeight), 220, intFontHeight))
            st = "Data otrzymania:"
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            count = 7
            st = dokument.Rows(0)("dok_dataotrzym")
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (220 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            count = 8
            st = dokument.Rows(0)("dok_tytul") + " wewnętrzna z tytułu nabycia wewnątrzwspólnotowego: " + nrf.nrf
            ev.Graphics.DrawString(st, TheFontB, FontColor, 20 + (szerokosc - ev.Graphics.MeasureString(st, TheFontB).Width) / 2, y + count * intFontHeight, New StringFormat)

            count = 9
            If dokument.Rows(0)("dok_podtytul").ToString.Trim.Length = 0 Then
                st = "Dokument dostawcy: " + dokument.Rows(0)("dok_NrPelnyOryg")
                ev.Graphics.DrawString(st, TheFont, FontColor, 20 + (szerokosc - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            Else

                ' Podtytul strony 1
                st = dokument.Rows(0)("dok_podtytul").ToString.Trim

                ev.Graphics.DrawString(st, TheFont, FontColor, 20 + (szerokosc - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

                count = 10
                st = "Dokument dostawcy: " + dokument.Rows(0)("dok_NrPelnyOryg")
                ev.Graphics.DrawString(st, TheFont, FontColor, 20 + (szerokosc - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            End If

            count = 11
            lewy = 40
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(lewy, CInt(y + count * intFontHeight), 300, intFontHeight))
            ' Two 300-wide boxes: the seller starts at x 40, and the buyer ends 20 short of szerokosc.
            prawy = szerokosc - 320

            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(prawy, CInt(y + count * intFontHeight), 300, intFontHeight))
            st = "Sprzedawca:"
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy + (300 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            st = "Nabywca:"
            ev.Graphics.DrawString(st, TheFont, FontColor, prawy + (300 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)

            z1 = GetLineText(IIf(sprzpdm, tx_nazwa.Trim, adres.Rows(0)("adrh_NazwaPelna").ToString.Trim), TheFont, 300, ev)

            sr = New StringReader(z1)

            st = sr.ReadLine
            count = 12
            While st IsNot Nothing
                ev.Graphics.DrawString(st, TheFont, FontColor, lewy, y + count * intFontHeight, New StringFormat)
                count += 1
                st = sr.ReadLine
            End While
            sr.Dispose()

            st = IIf(sprzpdm, tx_ulica.Trim.Replace(ControlChars.Cr, ""), adres.Rows(0)("adrh_adres").ToString.Trim)
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy, y + count * intFontHeight, New StringFormat)
            count += 1

            st = IIf(sprzpdm, tx_kod.Trim + " " + tx_miasto.Trim, adres.Rows(0)("adrh_kod").ToString.Trim + " " + adres.Rows(0)("adrh_miejscowosc").ToString.Trim)
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy, y + count * intFontHeight, New StringFormat)
            count += 1

            st = IIf(sprzpdm, "NIP: " + tx_nip.Trim, "NIP: " + adres.Rows(0)("adrh_nip").ToString.Trim)
            ev.Graphics.DrawString(st, TheFont, FontColor, lewy, y + count * intFontHeight, New StringFormat)
            ' i stores the line below the seller's NIP, so the taller of the two party blocks can
            ' decide where the table starts.
            i = count + 1

            z1 = GetLineText(tx_nazwa.Trim, TheFont, 300, ev)

            sr = New StringReader(z1)
            st = sr.ReadLine
            count = 12
            While st IsNot Nothing
                ev.Graphics.DrawString(st, TheFont, FontColor, prawy, y + count * intFontHeight, New StringFormat)
                count += 1
                st = sr.ReadLine
            End While

            sr.Dispose()

            st = tx_ulica.Trim.Replace(ControlChars.Cr, "")
            ev.Graphics.DrawString(st, TheFont, FontColor, prawy, y + count * intFontHeight, New StringFormat)
            count += 1
            st = tx_kod.Trim + " " + tx_miasto.Trim
            ev.Graphics.DrawString(st, TheFont, FontColor, prawy, y + count * intFontHeight, New StringFormat)
            count += 1
            st = "NIP: " + tx_nip.Trim
            ev.Graphics.DrawString(st, TheFont, FontColor, prawy, y + count * intFontHeight, New StringFormat)
            count += 1
            If i > count Then
                count = CShort(i)
            End If
            count += 1


            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(10 - c1, CInt(y + count * intFontHeight), 780 - tmp, intFontHeight))
            ev.Graphics.DrawRectangle(Pens.Black, New Rectangle(10 - c1, CInt(y + count * intFontHeight), 780 - tmp, intFontHeight))

            i = 0

            ' i is incremented at the top, so the loop visits columns 1 to 10. When PKWiU is
            ' hidden, step 3 draws the merged column 11 and skips 4. The same skip is used for the
            ' row separators below.
            While i <= 9
                i += 1

                If pokaz_pkwiu = False And i = 3 Then
                    ev.Graphics.DrawString(pozycja(11).ngl, fs9, FontColor, pozycja(11).sod + (pozycja(11).size - ev.Graphics.MeasureString(pozycja(11).ngl, fs9).Width) / 2, y + count * intFontHeight, New StringFormat)
                    ev.Graphics.DrawLine(Pens.Black, pozycja(11).sod, y + count * intFontHeight, pozycja(11).sod, y + (count + 1) * intFontHeight)
                    i += 1
                Else
                    ev.Graphics.DrawString(pozycja(i).ngl, fs9, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(pozycja(i).ngl, fs9).Width) / 2, y + count * intFontHeight, New StringFormat)
                    ev.Graphics.DrawLine(Pens.Black, pozycja(i).sod, y + count * intFontHeight, pozycja(i).sod, y + (count + 1) * intFontHeight)
                End If
            End While

            count += 1

            ' lpp is reset here, so stage 2 always starts from the first item row on a new print
            ' job.
            linia = 2
            strona = 1
            lpp = 0

        End If    'pierwsza linia


#Region "Drukowanie pozycji"
        If linia = 2 Then

            While lpp < pozycje.Rows.Count
                row = pozycje.Rows(lpp)
                ' Skipped rows still advance lpp, so they use up no space. The Lp. number shown is
                ' lpp + 1, the row's position in pozycje, so a skipped row leaves its number
                ' unused.
                If Not (graj And row("ob_ilosc") = 0 And row("ob_cenanetto") = 0) Then


                    'znacznik
                    ev.Graphics.DrawRectangle(Pens.Black, New Rectangle(10 - c1, CInt(y + count * intFontHeight), 780 - tmp, intFontHeight))

                    i = 0
                    While i <= 9
                        i += 1

                        If pokaz_pkwiu = False And i = 3 Then
                            ev.Graphics.DrawLine(Pens.Black, pozycja(11).sod, y + count * intFontHeight, pozycja(11).sod, y + (count + 1) * intFontHeight)
                            i = i + 1
                        Else
                            ev.Graphics.DrawLine(Pens.Black, pozycja(i).sod, y + count * intFontHeight, pozycja(i).sod, y + (count + 1) * intFontHeight)
                        End If
                    End While

#Region "Rysowanie"

                    ' ------------ Numer POZYCJI ---------------------
                    i = 1
                    st = (lpp + 1).ToString.Trim

                    ' fs8 text is drawn a tenth of a row below the line top. For example, a row
                    ' height of 15 gives Int(1.5) = 1.
                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width) / 2, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' -------------- Symbol Produktu ------------
                    i = 2
                    st = row("tw_symbol").ToString.Trim
                    st = zmlinie(st, ev, pozycja(i).size)

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' -------------- Nazwa Produktu -------------
                    If Not demo Then
                        st = row("tw_nazwa").ToString.Trim
                    Else
                        ' In demo mode only the first 15 characters of the name are kept, framed
                        ' by the demo markers. A name of 21 characters keeps 15; a shorter name is
                        ' kept whole.
                        st = "WERSJA DEMO *" + row("tw_nazwa").ToString.Trim.Substring(0, IIf(row("tw_nazwa").ToString.Trim.Length > 15, 15, row("tw_nazwa").ToString.Trim.Length)) + "* DEMO"

                    End If

                    If pokaz_pkwiu Then
                        i = 3
                        st = zmlinie(st, ev, pozycja(i).size)
                        ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                        ' -------------- PKWiU   --------------------
                        i = 4
                        ' When tw_PKWiU is blank, the cell falls back to tw_sww.
                        If row("tw_PKWiU").ToString.Trim.Length = 0 Then
                            st = row("tw_sww").ToString.Trim

                        Else
                            st = row("tw_pkwiu").ToString.Trim
                        End If

                        ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width) / 2, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)
                    Else
                        i = 11

                        st = zmlinie(st, ev, pozycja(i).size)

                        ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)
                    End If
                    ' -------------- WIELKOSC SPRZEDASY ---------------
                    i = 5
                    ' ob_znak gives the quantity its sign. Numeric cells are right-aligned as sod
                    ' + size - text width, with no halving. The format keeps three decimals, so
                    ' 2.5 prints as 2.500.
                    j = row("ob_ilosc") * row("ob_znak")
                    st = j.ToString("#####0.000")

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)


                    ' -------------- JM -------------------------
                    i = 6
                    st = row("ob_jm")

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width) / 2, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------- CENA NETTO -----------------
                    i = 7


                    ' For example, a net value of 100 with a quantity of 3 and no price gives
                    ' Math.Round(33.333…, 2) = 33.33.
                    If graj And row("ob_Cenanetto") = 0 And row("ob_WartNetto") <> 0 Then
                        j = Math.Round(row("ob_WartNetto") / row("ob_ilosc"), 2)
                    Else
                        j = row("ob_Cenanetto")
                    End If

                    ' The spaces in this pattern are literal group separators. 1234.5 prints as 1
                    ' 234.50, with the decimal mark taken from the current culture.
                    st = j.ToString("# ### ### ##0.00")

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------- VAT symbol ------------------
                    i = 8
                    st = row("vat_symbol")

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width) / 2, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------- VAT kwota -------------------
                    i = 9
                    j = row("ob_WartVat") * row("ob_znak")

                    ' The minus sign is added in front of the trimmed absolute value. This keeps
                    ' the sign right next to the digits rather than ahead of the pattern's spaces.
                    ' The same construction is used for every amount below.
                    st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------- Wartosc netto   -------------------
                    i = 10
                    j = row("ob_WartNetto") * row("ob_znak")

                    st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, pozycja(i).sod + (pozycja(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    '------------------------------------------

                    count = nlp(ev, CShort(wysokosc), CShort(y), 1)
#End Region

                    ' lpp moves past the row before the page-break check, so the row just drawn is
                    ' not repeated on the next page.
                    lpp += 1

                    If count = 4 Then
                        ev.HasMorePages = True
                        zwolnij()

                        Exit Sub
                    End If
                Else
                    lpp += 1

                End If

            End While


            linia = 3
        End If
#End Region

#Region "Rysowanie Vat po segmentach"
        If linia = 3 Then

            ' The whole VAT table must fit in one piece: a header line, one line per rate and a
            ' total line. For example, 3 rates need 5 lines. If nlp reports a break, the table
            ' moves whole to the next page, and this stage runs again there with i = 4.
            i = count
            count = nlp(ev, CShort(wysokosc), CShort(y), CByte(vat.Rows.Count + 2))
            If count = 4 Then
                ev.HasMorePages = True
                zwolnij()
                Exit Sub
            End If
            ' When the table fits, count goes back to the saved line plus one blank line. The
            ' table is drawn at that position rather than at the position nlp returned.
            count = CShort(i + 1)


            'znacznik
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(141 - c1, CInt(y + count * intFontHeight), 576, intFontHeight))
            ev.Graphics.DrawRectangle(Pens.Black, New Rectangle(141 - c1, CInt(y + count * intFontHeight), 576, intFontHeight))

            i = 0
            While i <= 3
                i += 1
                ev.Graphics.DrawString(vtr(i).ngl, fs9, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(vtr(i).ngl, fs9).Width) / 2, y + count * intFontHeight, New StringFormat)
                ev.Graphics.DrawLine(Pens.Black, vtr(i).sod, y + count * intFontHeight, vtr(i).sod, y + (count + 1) * intFontHeight)

            End While
            count += 1

            ' lpp is reused here as the index into vat. It restarts at 0 because the item rows are
            ' already finished.
            lpp = 0
            While lpp < vat.Rows.Count
                row = vat.Rows(lpp)
                If Not (graj And row("vt_wartnetto") = 0 And row("vt_wartvat") = 0 And row("vt_wartbrutto") = 0) Then

                    'znacznik
                    ev.Graphics.DrawRectangle(Pens.Black, New Rectangle(141 - c1, CInt(y + count * intFontHeight), 576, intFontHeight))


                    i = 0
                    While i <= 3
                        i += 1
                        ev.Graphics.DrawLine(Pens.Black, vtr(i).sod, y + count * intFontHeight, vtr(i).sod, y + (count + 1) * intFontHeight)

                    End While

                    ' ------------ VAT stawka ---------------------
                    i = 1

                    st = row("vat_nazwa").ToString.Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod, y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------ VAT WARTOSC NETTO --------------
                    i = 2

                    j = row("vt_wartnetto")

                    st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    ' ------------ VAT KWOTA VAT ------------------
                    i = 3
                    j = row("vt_wartvat")

                    st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    '---------------------------------
                    i = 4
                    j = row("vt_wartbrutto")

                    st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

                    ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

                    count += 1

                End If
                lpp += 1

            End While
            'Suma sumarum
            i = 1
            st = "Razem:"
            ' "Razem:" is right-aligned inside the rate column. The totals beside it come from
            ' dtwarwal and are not summed from the rate rows.
            ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

            ' --------------- Suma Netto -------------------------
            i = 2
            j = dtwarwal.Rows(0)("dok_WartNetto")

            st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

            ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

            ' ----------- Suma Vat ----------------------------            

            i = 3
            j = dtwarwal.Rows(0)("dok_WartVat")

            st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

            ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

            ' ----------- Suma Brutto -------------------------
            i = 4
            j = dtwarwal.Rows(0)("dok_WartBrutto")

            st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

            ev.Graphics.DrawString(st, fs8, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, fs8).Width), y + count * intFontHeight + Int(intFontHeight * 0.1), New StringFormat)

            linia = 4

        End If
#End Region

#Region "Stopka"
        If linia = 4 Then

            i = count
            ' The footer asks nlp for 8 lines before drawing. If they fit, it starts two lines
            ' below the VAT total.
            count = nlp(ev, CShort(wysokosc), CShort(y), 8)

            If count = 4 Then
                ev.HasMorePages = True
                zwolnij()
                Exit Sub
            End If
            count = CShort(i + 2)

            ' The grey band spans 360 to 717, the same right edge as the VAT table. The gross
            ' amount is right-aligned in the vtr(4) column under the "wartość brutto" heading.
            ev.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(360 - c1, CInt(y + count * intFontHeight), 357, intFontHeight))
            ev.Graphics.DrawString("Razem brutto:", fs11b, FontColor, 365 - c1, y + count * intFontHeight, New StringFormat)

            i = 4
            j = dtwarwal.Rows(0)("dok_WartBrutto")

            st = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("# ### ### ##0.00").Trim

            ev.Graphics.DrawString(st, TheFontB, FontColor, vtr(i).sod + (vtr(i).size - ev.Graphics.MeasureString(st, TheFontB).Width), y + count * intFontHeight, New StringFormat)

            count += 1

            ev.Graphics.DrawString("Słownie:", fs9b, FontColor, 365 - c1, y + count * intFontHeight, New StringFormat)

            ' The first line of the amount in words is drawn on the same line as "Słownie:", at x
            ' 449. The text is wrapped to 268 wide, so that line and the ones below stay inside
            ' the band.
            st_slownie = Slownie(CDbl(dtwarwal.Rows(0)("dok_WartBrutto")), False, True, "PLN", "gr")

            '-----------------------------------------------------------------------


            z1 = GetLineText(st_slownie, fs9, 268, ev)
            sr = New StringReader(z1)

            st = sr.ReadLine
            While st IsNot Nothing
                ev.Graphics.DrawString(st, fs9, FontColor, 449 - c1, y + count * intFontHeight, New StringFormat)
                count += 1
                st = sr.ReadLine
            End While

            sr.Dispose()

            ' The currency note is printed unless the rate is exactly 1 and the currency is PLN.
            ' The foreign amount is the PLN net value divided by wt_kurs. For example, a net of
            ' 900 at a rate of 4.5 gives 200.00.
            If Not (nrf.wt_kurs = 1 And nrf.wt_waluta = "PLN") Then


                st = "UWAGI: Dokument wystawiono przy kursie 1 " + nrf.wt_waluta + " = " + nrf.wt_kursstr + " PLN" + _
                      (IIf(nrf.data.Trim.Length > 0, " z dnia: " + nrf.data, "")) + _
                      (IIf(nrf.bank.Trim.Length > 0, "    Bank: " + nrf.bank, ""))
                count += 1

                ev.Graphics.DrawString(st, TheFont, FontColor, 44, y + count * intFontHeight, New StringFormat)
                count += 1

                j = dtwarwal.Rows(0)("dok_Wartnetto") / nrf.wt_kurs

                ' st_slownie is reused here to hold the formatted foreign amount. The words for
                ' the total have already been drawn above.
                st_slownie = IIf(j >= 0, "", "-") + Math.Abs(j).ToString("### ### ### ##0.00").Trim


                st = "              Wartość dokumentu oryginalnego w walucie: " + st_slownie + " " + nrf.wt_waluta + _
                    (IIf(nrf.tbl.Trim.Length > 0, "       Tabela: " + nrf.tbl, ""))

                ev.Graphics.DrawString(st, TheFont, FontColor, 44, y + count * intFontHeight, New StringFormat)
                count += 1
            End If

            st = "Podpis osoby upoważnionej"
            count += 1
            ' The signature caption is centred over a 325-wide area starting at x 44. A 3-unit
            ' black bar is drawn on the line below it.
            ev.Graphics.DrawString(st, TheFont, FontColor, 44 + (325 - ev.Graphics.MeasureString(st, TheFont).Width) / 2, y + count * intFontHeight, New StringFormat)
            count += 1

            ev.Graphics.FillRectangle(Brushes.Black, New Rectangle(44, CInt(y + count * intFontHeight), 325, 3))

        End If
#End Region
        '_________________________________________---
        lastpage(ev, CShort(wysokosc), CShort(y))
        zwolnij()
        ev.HasMorePages = False
        linia = 1
    End Sub


End Class
