''' <summary>
''' Collects a cost amount typed in a currency picked in cb_waluta and converts it to the document
''' currency, showing the result live in lb_kwota_dok. The caller sets Ldok_wal and Ldok_kurs before
''' showing the form, then reads wynik, kwota and kwotadok after it closes. Each edit, currency
''' change or confirm goes through przelicz, which rewrites both amounts. Cancel leaves wynik False
''' and kwota zero.
''' </summary>
Public Class fm_koszty
    Public wynik As Boolean
    Public kwota As Double
    Public kwotadok As Double
    Public Ldok_kurs As Double
    Public Ldok_wal As String

    Private Sub fm_koszty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rb_koszty_wartosc.Checked = True
        wynik = False
        kwota = 0

    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        wynik = False
        kwota = 0
        Me.Close()
    End Sub

    Private Sub bt_przelicz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_przelicz.Click
        przelicz()
        ' Recomputing first keeps the fields current even if the textbox never lost focus.
        wynik = True
        Me.Close()
    End Sub

    Private Sub tx_wartpsc_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tx_wartpsc.Leave
        Dim tekst As String
        Dim nr As Double
        nr = 0
        tekst = tx_wartpsc.Text.Trim
        Try
            nr = Val(tekst.Replace(",", "."))
            If nr < 0 Then nr = 0
            tekst = nr.ToString("### ### ### ##0.00").Trim
        Catch ex As Exception

        End Try

        tx_wartpsc.Text = tekst
        przelicz()
    End Sub

    Public Sub przelicz()
        kwota = 0
        kwotadok = 0
        Try
            ' Val skips spaces, so grouped text such as "1 234.00" reads back as 1234.
            kwota = Val(tx_wartpsc.Text.Trim.Replace(",", "."))
        Catch ex As Exception
            kwota = 0
        End Try

        If kwota < 0 Then kwota = 0

        If cb_waluta.Text = Ldok_wal Then
            kwotadok = kwota
        Else
            ' For example, 100 with rate 4 gives 25.00.
            kwotadok = Math.Round(kwota / Ldok_kurs, 2)
        End If

        lb_kwota_dok.Text = "= w walucie dokumentu: " + kwotadok.ToString("### ### ### ##0.00") + " " + Ldok_wal
    End Sub

    Private Sub cb_waluta_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_waluta.SelectedIndexChanged
        przelicz()
    End Sub
End Class
