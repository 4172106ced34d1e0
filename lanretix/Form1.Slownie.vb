' Builds invoice output for the form. Print checks that a grid row is selected, calls
' load_dane_fakt twice (first to get the currency fields through fn_nrfw, then with the real rate)
' and sends ThePrintDocument through a print dialog. nlns moves a row counter through 65-row pages
' of an Excel worksheet and writes a continuation footer at each page break. Slownie spells an
' amount in Polish words by three-digit groups, using helpers that share the Przerwa spacing flag
' and the IDziesiatka tens digit as form fields. The Shown handler sets a current-year date range,
' reads registry configuration and loads warehouses and invoices, and later date, combo and menu
' events reload the invoice list.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'declare printdoc and printdialog objects

    Private Function nlns(ByVal ew As Microsoft.Office.Interop.Excel.Worksheet, Optional ByVal sect As Short = 1) As String
        'procedura ilościowa
        Dim tmp As String
        ' Clamping linia to the break row makes the next test true, so any overflowing request
        ' takes the page-break branch.
        If linia + sect >= strona * 65 - 3 Then linia = strona * 65 - 3
        If linia = strona * 65 - 3 Then
            linia += 1
            tmp = linia.ToString.Trim
            ew.Range("C" + tmp + ":D" + tmp).Merge()
            ew.Range("I" + tmp + ":J" + tmp).Merge()
            ew.Range("C" + tmp).Value = "Ciąg dalszy na następnej strone..."
            ew.Range("I" + tmp).Value = "Strona " & strona.ToString.Trim
            ' Skips the rest of this page and the top of the next, leaving linia on row 65 *
            ' strona + 4.
            linia += 6
            tmp = linia.ToString.Trim

            ' The next page's rows, columns A to K, are formatted before strona is incremented,
            ' because these ranges are computed from the current page number.
            ew.Range("A" & (65 * strona + 1).ToString.Trim & ":K" & (65 * strona + 65).ToString.Trim).Interior.ColorIndex = 2
            ew.Range("A" & (65 * strona + 1).ToString.Trim & ":K" & (65 * strona + 65).ToString.Trim).Font.Bold = False
            ew.Range("A" & (65 * strona + 1).ToString.Trim & ":K" & (65 * strona + 65).ToString.Trim).Font.Size = 10
            strona += 1
            ' Keeps the fit-to-pages height equal to the number of pages used so far.
            ew.PageSetup.FitToPagesTall = strona
        Else
            linia += 1
        End If
        nlns = linia.ToString.Trim
    End Function
    ''' <summary>
    ''' Sets the default range to January 1 through December 31 of the current year, then prepares
    ''' configuration before any data is loaded.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        dt1.Value = "01/01/" & Date.Now.Year.ToString
        dt2.Value = New Date(Date.Now.Year, 12, 31)
        srv_db = ""

        ReadLicense("", False)
        If konfiguracja.CheckRegKey(False, "SOFTWARE\\RALSAZA\\SGTW") = False Then
            konfiguracja.CreateRegKey()
            com_first = True
        Else
            com_first = False
        End If
        konfiguracja.ReadConfigKey(0)

        ' com_first is True only when the registry key was just created, so this runs on a first
        ' start with com_dll set.
        If com_dll = True And com_first = True Then
            konfiguracja.CreateRegKeyCom()
            gt_login = ""
            gt_pass = ""
        End If
        If com_dll = True Then
            mnu_zmienpdm.Enabled = False
        End If
        load_magazyny(srv_db)
        ' check_login runs only when com_dll is False, between load_magazyny and load_faktury, the
        ' same order mnu_zmienpdm_Click uses.
        If com_dll = False Then check_login()
        load_faktury(srv_db)
    End Sub

    ''' <summary>
    ''' Reloads only once loaded is True, so date changes made while it is False cause no query.
    ''' </summary>
    Private Sub dt1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dt1.ValueChanged
        If loaded Then load_faktury(srv_db)
    End Sub

    Private Sub dt2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dt2.ValueChanged
        If loaded Then load_faktury(srv_db)

    End Sub
    ''' <summary>
    ''' Spells Nr in Polish words. Format True gives the whole part, "kropka" and the two fractional
    ''' digits, and False gives the whole part, strzl, the fractional digits and strgr. Spacja goes
    ''' into the shared Przerwa field that every helper reads to add trailing spaces. Example: 2015
    ''' with Format False gives "dwa tysiące piętnaście zł zero gr".
    ''' </summary>
    Public Function Slownie(ByVal Nr As Double, Optional ByVal Format As Boolean = True, Optional ByVal Spacja As Boolean = True, Optional ByVal strzl As String = "zł", Optional ByVal strgr As String = "gr")
        'procedura z formuły vba
        Dim tmp As String = ""
        Dim Zlotowki As String = ""
        Dim Grosze As String = ""
        Dim Szl As String = ""
        Dim Dziesiatka As String = ""
        Dim Jednostka As String = ""
        Przerwa = Spacja
        Dim bMinus As Boolean
        Dim iMod As Integer
        ' The sign is stripped here and restored as a "minus" prefix at the end, so the range
        ' check and digit parsing see only non-negative values.
        If Nr < 0.0 Then
            bMinus = True
            Nr = System.Math.Abs(Nr)
        Else
            bMinus = False
        End If
        ' Zero returns fixed text without calling the digit helpers.
        If Nr = 0.0 Then
            If Format Then
                If Przerwa Then tmp = "zero kropka zero" Else tmp = "zerokropkazero"
            Else
                If Przerwa Then tmp = "zero " & strzl & " zero " & strgr Else tmp = "zero" & strzl & "zero" & strgr
            End If
            Slownie = tmp
        ElseIf Nr > 9999999999999.99 Then
            MsgBox("Funkcja działa poprawnie" & vbLf & "tylko w zakresie" & vbLf & "od - 9 999 999 999 999.99" & vbLf & "do + 9 999 999 999 999.99")
            Slownie = "Zły zakres danych."
        Else
            ' Splits on the first comma of Nr.ToString, which is the decimal separator only when
            ' the current culture formats doubles with a comma. With no comma, the fraction is
            ' spelled as zero.
            Zlotowki = Nr.ToString.Trim
            iMod = InStr(Zlotowki, ",")
            If iMod > 0 Then
                ' The fraction is padded and cut to two digits, so it is truncated, not rounded:
                ' 12.5 gives "50" and 1.239 gives "23".
                Grosze = (Zlotowki.Substring(iMod) + "00").Substring(0, 2)
                ' Dziesiatki sets IDziesiatka as a side effect. When it is 1, the teen word
                ' already includes the units, so Jednostki is skipped, here and in the group loop.
                Dziesiatka = Dziesiatki(strright(Grosze, 2))
                If IDziesiatka <> 1 Then Jednostka = Jednostki(strright(Grosze, 1))
                If Format Then
                    ' With Format True a zero tens digit is spoken, so 0.05 spells its fraction as
                    ' "zero pięć".
                    If IDziesiatka = 0 Then
                        If Przerwa Then Grosze = " " + Dziesiatka + "zero " + Jednostka Else Grosze = Dziesiatka + "zero" + Jednostka
                    Else
                        If Przerwa Then Grosze = " " + Dziesiatka + Jednostka Else Grosze = Dziesiatka + Jednostka
                    End If
                Else
                    If Przerwa Then Grosze = " " + Dziesiatka + Jednostka + strgr Else Grosze = Dziesiatka + Jednostka + strgr
                End If
                Zlotowki = Zlotowki.Substring(0, iMod - 1).Trim
            Else
                If Format Then
                    If Przerwa Then Grosze = " zero" Else Grosze = "zero"
                Else
                    If Przerwa Then Grosze = " zero " + strgr Else Grosze = "zero" + strgr
                End If
            End If
            ' Each pass spells the last three digits of Zlotowki and then drops them, so ilosc
            ' counts groups: 1 for units, 2 for thousands, and 3 to 5 for the KMil names. KTys and
            ' KMil receive the whole remaining string and read only its last digits, returning
            ' nothing for a 000 group.
            If Val(Zlotowki) <> 0 Then
                Dim ilosc As Object = 1
                Do While Zlotowki <> ""
                    Dim lSetka As Object = ""
                    Dim lDziesiatka As Object = ""
                    Dim lJednostka As Object = ""
                    ' Padding keeps strright from throwing on short groups. For example, "5"
                    ' becomes "0005", so Setki sees "005".
                    lSetka = Setki(strright("000" & Zlotowki, 3))
                    lDziesiatka = Dziesiatki(strright("00" & Zlotowki, 2))
                    If IDziesiatka <> 1 Then lJednostka = Jednostki(strright(Zlotowki, 1))
                    Select Case ilosc
                        Case 1 : tmp = lSetka & lDziesiatka & lJednostka
                        Case 2 : tmp = lSetka & lDziesiatka & lJednostka & KTys(Zlotowki)
                        Case 3 : tmp = lSetka & lDziesiatka & lJednostka & KMil(Zlotowki, ilosc)
                        Case 4 : tmp = lSetka & lDziesiatka & lJednostka & KMil(Zlotowki, ilosc)
                        Case 5 : tmp = lSetka & lDziesiatka & lJednostka & KMil(Zlotowki, ilosc)
                    End Select
                    ' Groups are prepended because the loop produces them from the lowest upwards.
                    Szl = tmp + Szl

                    If Len(Zlotowki) > 3 Then
                        Zlotowki = Zlotowki.Substring(0, Len(Zlotowki) - 3)
                        ilosc += 1
                    Else
                        Zlotowki = ""
                    End If
                Loop
            Else
                If Przerwa Then Szl = "zero " Else Szl = "zero"
            End If
            If Format Then
                ' Trim removes the trailing space that the helpers add when Przerwa is True.
                Slownie = Trim(Szl + "kropka" + Grosze)
            Else
                Slownie = Trim(Szl + strzl + Grosze)
            End If
            If bMinus Then
                If Przerwa Then
                    Slownie = "minus " + Slownie
                Else
                    Slownie = "minus" + Slownie
                End If
            End If

        End If


    End Function

    ''' <summary>
    ''' Chooses the thousands word from the group's last digits. A 000 group gives nothing, a
    ''' last-two-digits value of 1 gives "tysiąc", and 12 to 14 give "tysięcy". Otherwise a last
    ''' digit of 2, 3 or 4 gives "tysiące" and anything else "tysięcy". Example: group "2" gives
    ''' "tysiące", and "15" gives "tysięcy".
    ''' </summary>
    Private Function KTys(ByVal Numer As Object) As String
        'procedura z formuły vba
        Dim tmp As Long
        Dim tResult As String = ""
        tmp = Val(strright("000" & Numer, 3))
        If tmp = 0 Then
            KTys = ""
        Else
            tmp = Val(strright("00" & Numer, 2))
            If tmp = 1 Then
                tResult = "ąc"
                'dotyczy tylko tysięcy!
            ElseIf tmp = 12 Or tmp = 13 Or tmp = 14 Then
                tResult = "ęcy"
            Else
                tmp = Val(strright("0" & Numer, 1))
                Select Case tmp
                    Case 2, 3, 4
                        tResult = "ące"
                    Case Else
                        tResult = "ęcy"
                End Select
            End If
            If Przerwa And tResult.Trim.Length > 0 Then tResult += " "
            KTys = "tysi" + tResult
        End If
    End Function

    ''' <summary>
    ''' Applies the same digit rules as KTys to the name sNazwa(L), with suffixes "", "y" and "ów".
    ''' L must be 3, 4 or 5, the only filled entries. Unlike KTys, it adds the Przerwa space even
    ''' after an empty suffix. Example: group "3" with L = 3 gives "miliony ".
    ''' </summary>
    Private Function KMil(ByVal Numer As Object, ByVal L As Object) As String
        'procedura z formuły vba
        Dim tmp As Long
        Dim tResult As String = ""
        Dim sNazwa(5) As String
        sNazwa(3) = "milion"
        sNazwa(4) = "miliard"
        sNazwa(5) = "bilion"
        tmp = Val(strright("000" & Numer, 3))
        If tmp = 0 Then
            KMil = ""
        Else
            tmp = Val(strright("00" & Numer, 2))
            If tmp = 1 Then
                tResult = ""
            ElseIf tmp = 12 Or tmp = 13 Or tmp = 14 Then
                tResult = "ów"
            Else
                tmp = Val(strright("0" & Numer, 1))
                Select Case tmp
                    Case 2, 3, 4
                        tResult = "y"
                    Case Else
                        tResult = "ów"
                End Select
            End If
            If Przerwa Then tResult += " "
            KMil = sNazwa(L) + tResult
        End If
    End Function

    ''' <summary>
    ''' Reads only the first character, so callers pass exactly three digits. A leading 0 gives an
    ''' empty string.
    ''' </summary>
    Private Function Setki(ByVal Numer As String) As String
        'procedura z formuły vba
        Dim tResult As String = ""
        Select Case CShort(Val(Numer.Substring(0, 1)))
            Case 1 : tResult = "sto"
            Case 2 : tResult = "dwieście"
            Case 3 : tResult = "trzysta"
            Case 4 : tResult = "czterysta"
            Case 5 : tResult = "pięćset"
            Case 6 : tResult = "sześćset"
            Case 7 : tResult = "siedemset"
            Case 8 : tResult = "osiemset"
            Case 9 : tResult = "dziewięćset"
        End Select
        If Przerwa And tResult.Trim.Length > 0 Then tResult += " "
        Setki = tResult
    End Function

    ''' <summary>
    ''' Expects two digits and stores the first in the shared IDziesiatka, which Slownie reads right
    ''' after the call. A tens digit of 1 picks a teen word from the whole value, and 0 returns
    ''' empty.
    ''' </summary>
    Private Function Dziesiatki(ByVal Number As String) As String
        'procedura z formuły vba
        Dim tResult As String = ""
        IDziesiatka = CShort(Val(Number.Substring(0, 1)))
        If IDziesiatka = 1 Then
            Select Case Val(Number)
                Case 10 : tResult = "dziesięć"
                Case 11 : tResult = "jedenaście"
                Case 12 : tResult = "dwanaście"
                Case 13 : tResult = "trzynaście"
                Case 14 : tResult = "czternaście"
                Case 15 : tResult = "piętnaście"
                Case 16 : tResult = "szesnaście"
                Case 17 : tResult = "siedemnaście"
                Case 18 : tResult = "osiemnaście"
                Case 19 : tResult = "dziewiętnaście"
            End Select
        Else
            Select Case IDziesiatka
                Case 2 : tResult = "dwadzieścia"
                Case 3 : tResult = "trzydzieści"
                Case 4 : tResult = "czterdzieści"
                Case 5 : tResult = "pięćdziesiąt"
                Case 6 : tResult = "sześćdziesiąt"
                Case 7 : tResult = "siedemdziesiąt"
                Case 8 : tResult = "osiemdziesiąt"
                Case 9 : tResult = "dziewięćdziesiąt"
            End Select
        End If
        If Przerwa And tResult.Trim.Length > 0 Then tResult += " "
        Dziesiatki = tResult
    End Function

    ''' <summary>
    ''' Only the last character counts. Val turns it into a number that is then compared as text,
    ''' and 0 leaves the result empty, so zero units add nothing.
    ''' </summary>
    Private Function Jednostki(ByVal Numer As Object) As String
        'procedura z formuły vba
        Dim tResult As String = ""
        Dim tmp As String
        tmp = Val(strright(Numer, 1))
        If tmp = "1" Then
            tResult = "jeden"
        ElseIf tmp = "2" Then
            tResult = "dwa"
        ElseIf tmp = "3" Then
            tResult = "trzy"
        ElseIf tmp = "4" Then
            tResult = "cztery"
        ElseIf tmp = "5" Then
            tResult = "pięć"
        ElseIf tmp = "6" Then
            tResult = "sześć"
        ElseIf tmp = "7" Then
            tResult = "siedem"
        ElseIf tmp = "8" Then
            tResult = "osiem"
        ElseIf tmp = "9" Then
            tResult = "dziewięć"
        End If
        If Przerwa And tResult.Trim.Length > 0 Then tResult += " "
        Jednostki = tResult
    End Function

    ''' <summary>
    ''' Throws if ile is more than the length of tekst, which is why callers pad with zeros first.
    ''' </summary>
    Function strright(ByVal tekst As String, ByVal ile As Short) As String
        'Funkcja tekstowa, pobierająca od końca n znaków
        strright = tekst.Substring(tekst.Length - ile)
    End Function

    Private Sub druk_fakt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles druk_fakt.Click
        Print()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_oprg.Click
        Dim okno As New fm_about
        okno.init(False)
        okno.Dispose()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_exit.Click
        Me.Close()
    End Sub

    Private Sub mnu_konfiguracja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_konfiguracja.Click
        konfiguracja.ReadConfigKey(1)
    End Sub

    Private Sub mnu_drukuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_drukuj.Click
        Me.Print()
    End Sub

    Private Sub mnu_preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_preview.Click
        preview_fakt()
    End Sub

    ''' <summary>
    ''' When com_dll is False, repeats the Form1_Shown load sequence after ReadConfigKey(4). With
    ''' com_dll set, Form1_Shown has already disabled this item.
    ''' </summary>
    Private Sub mnu_zmienpdm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_zmienpdm.Click
        If com_dll = False Then
            konfiguracja.ReadConfigKey(4)
            load_magazyny(srv_db)
            check_login()
            load_faktury(srv_db)
        End If
    End Sub

    Private Sub mgx_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mgx_combo.SelectedIndexChanged
        If loaded Then load_faktury(srv_db)
    End Sub

    ''' <summary>
    ''' Prints the invoice in the selected grid row, identified by the first cell's formatted value
    ''' as an integer id.
    ''' </summary>
    Protected Sub Print()
        linia = 1
        ' Stops with a tooltip when the grid is empty or has no current cell, which
        ' CurrentCellAddress reports as -1 coordinates.
        If dane.Rows.Count = 0 Or dane.CurrentCellAddress.X = -1 Or dane.CurrentCellAddress.Y = -1 Then
            ToolTip1.Show("Nie zaznaczono" + vbCrLf + "żadnej faktury", Me, 50, 150, 5000)
            Exit Sub
        End If
        linia = 1
        Dim id As Integer = CInt(dane.CurrentRow.Cells(0).FormattedValue)
        ' The first load uses rate "1.0" without multi-currency, so that fn_nrfw can read the
        ' invoice's currency fields. The second load uses the real rate string.
        If load_dane_fakt(id, "1.0", False) = True Then
            nrf = fn_nrfw()
            If nrf.blad = False Then
                Dim multiwaluta As Boolean = True
                ' And binds tighter than Or, so multi-currency is off when both rate and currency
                ' equal their originals, or when the original is PLN at rate 1.
                If nrf.wt_kurs = nrf.wt_kurs_org And nrf.wt_waluta = nrf.wt_waluta_org Or _
                    (nrf.wt_kurs_org = 1 And nrf.wt_waluta_org = "PLN") Then multiwaluta = False
                If load_dane_fakt(id, nrf.wt_kursstr, multiwaluta) = True Then
                    Try
                        ' Attaching the document lets the printer chosen in the dialog apply to
                        ' ThePrintDocument before it prints.
                        printDialog1.Document = ThePrintDocument


                        If printDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ThePrintDocument.Print()
                        End If
                    Catch ex As Exception
                        MsgBox("Nie udało się zainicjować wydruku. Opis błędu: " + ex.Message)

                    End Try
                End If
            End If
        End If

    End Sub
End Class
