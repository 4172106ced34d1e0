Public Class fm_about

    ''' <summary>
    ''' Shows the box as a modal dialog with the program, its version and the licence. The program
    ''' always passes False.
    ''' </summary>
    Public Sub init(ByVal startowy As Boolean)
        lb_program.Text = Form1.reg_proj
        lb_wersja.Text = "Wersja: " & Form1.Reg_Proj_Wersja
        lb_licencja.Text = "Licencja: " & Form1.licnazwa & IIf(Form1.Licencja_Numer > 0, " nr " & Form1.Licencja_Numer.ToString, "")
        ShowDialog()
    End Sub

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        Close()
    End Sub
End Class
