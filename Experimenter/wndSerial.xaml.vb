Imports System.Windows

Public Class wndSerial
    Dim se As New SerialEngine
    Private Sub cmdRegister_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles cmdRegister.Click

        se.SerialKey = txtKey.Text

        ' The key is accepted when isValid is true and the key is either not expired or has no
        ' expiry at all.
        If se.isValid And (se.isExpired = False Or se.Expires = False) Then
            My.Settings.SerialNumber = txtKey.Text
            My.Settings.Save()
            MessageBox.Show("Thank you for registering!")
            ' Setting DialogResult closes the window when it is shown as a dialog.
            Me.DialogResult = True
        Else
            MessageBox.Show("Invalid Licence Key")
        End If

    End Sub

    Private Sub cmdRegister_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles cmdRegister.Loaded

    End Sub

    Private Sub lblSN_MouseRightButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lblSN.MouseRightButtonDown
        ' A right-click copies the first value from Generate to the clipboard, then moves focus to
        ' the key box.
        Clipboard.SetText(se.Generate.First)
        txtKey.Focus()
    End Sub
End Class
