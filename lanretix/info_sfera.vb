' Dialog that reports its outcome through wynik: OK sets it True and saves the checkbox state,
' while cancel sets it False and saves nothing. Callers read wynik after the form closes.
Partial Public Class info_sfera

    Public wynik As Boolean = False

    Public Sub New()
        MyBase.New()

        'Wywołanie wymaganej metody projektanta formularzy systemu Windows.
        InitializeComponent()

    End Sub

    Private Sub bt_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        wynik = True
        ' The checkbox state is written under the sfera_info key as "1" when checked and "0"
        ' otherwise.
        konfiguracja.WriteRegKey(False, "sfera_info", CStr(IIf(ch_info_wiecej.Checked, "1", "0")))
        Close()
    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        wynik = False
        Close()
    End Sub

End Class
