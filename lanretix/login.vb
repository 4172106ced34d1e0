''' <summary>
''' Checks the password typed for the user picked in a list against the stored password in
''' Form1.pracownicy, using the InsERT.Dodatki encoding. Both the OK button and Enter in the
''' password box run the same check. On success it passes the encoded password, the login name and a
''' success flag to Form1, then closes. After more than three failed tries, or on any exception, the
''' application ends, and Cancel ends it at once.
''' </summary>
Public Class login
    ''' <summary>
    ''' Counts password attempts across calls. It is only incremented after a user is selected.
    ''' </summary>
    Public liczba_prob As Byte = 0

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        chkpsw()
    End Sub
    Private Sub chkpsw()
        Dim haslo_zapisane As String = ""
        If gt_login.SelectedIndex = -1 Then
            tipshow(gt_login, "Nie wybrano użytkownika....")
            Exit Sub
        End If
        ' The list index is used directly as the table row index, so the list order must match the
        ' row order.
        haslo_zapisane = Form1.pracownicy.Rows(gt_login.SelectedIndex).Item("uz_Haslo").ToString
        ' Counted before checking, so the fourth wrong entry ends the program (4 > 3), while the
        ' first three only show a tip.
        liczba_prob += 1
        Try
            Dim dodatki As New InsERT.Dodatki
            ' When no password is stored, only an empty entry is accepted.
            If String.IsNullOrEmpty(haslo_zapisane) Then
                If String.IsNullOrEmpty(gt_pass.Text.Trim) Then
                    Form1.gt_pass = dodatki.Szyfruj(gt_pass.Text.Trim)
                    Form1.gt_login = gt_login.Text.Trim
                    Form1.loginok = True
                    Me.Close()
                Else
                    If liczba_prob > 3 Then
                        End
                    Else
                        tipshow(bt_ok, "Błędne hasło logowania....")
                        gt_pass.Text = ""
                        gt_pass.Focus()
                    End If
                    Exit Sub
                End If
            Else
                If dodatki.SzyfrySaRowne(haslo_zapisane, dodatki.Szyfruj(gt_pass.Text.Trim)) Then
                    Form1.gt_pass = dodatki.Szyfruj(gt_pass.Text.Trim)
                    Form1.gt_login = gt_login.Text.Trim
                    Form1.loginok = True
                    Me.Close()
                Else
                    If liczba_prob > 3 Then
                        End
                    Else
                        tipshow(bt_ok, "Błędne hasło logowania....")
                        gt_pass.Text = ""
                        gt_pass.Focus()
                    End If
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd Sfera GT sprawdzania hasła", ex, Nothing, Nothing)
            End
        End Try
    End Sub
    Public Sub tipshow(ByVal obj As Control, ByVal tekst As String)
        ' Shown first for 1 ms and then for 5 s, placed half a width right of and 1.5 heights
        ' below the control's top-left corner on this form.
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + (1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst, Me, obj.Location.X + (obj.Size.Width / 2), obj.Location.Y + (1.5 * obj.Size.Height), 5000)
    End Sub


    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        End
    End Sub

    Private Sub gt_pass_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gt_pass.KeyDown
        If e.KeyCode = Keys.Enter Then chkpsw()
    End Sub

End Class
