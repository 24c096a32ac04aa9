Imports DORVAVEX

Class MainWindow

    ''' <summary>
    ''' 文字編集ダイアログを開き、結果と編集後の文字列を表示する
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As RoutedEventArgs) Handles btnEdit.Click
        Dim strText As String = "株式会社サンプル"
        Dim blnResult As Boolean = ElrezoDialogInit.OpenContentEditDialog(strText, "[入力範囲] 20文字", 20, "会社名", Me)
        txtResult.Text = String.Format("{0}: {1}", blnResult, strText)
    End Sub

    ''' <summary>
    ''' パスワードダイアログを開き、結果と戻された新しいパスワードを表示する
    ''' </summary>
    Private Sub btnPassword_Click(sender As Object, e As RoutedEventArgs) Handles btnPassword.Click
        ' Setting Owner to Me ties the dialog to this window, and WPF keeps an owned window above
        ' its owner while it is open.
        Dim dlgPassword As New ElrezoPasswordDaialog With {.OldPassword = "old", .Owner = Me}
        ' ShowDialog returns a nullable Boolean, and GetValueOrDefault maps Nothing to False, so
        ' txtResult always shows True or False.
        Dim blnResult As Boolean = dlgPassword.ShowDialog().GetValueOrDefault()
        ' NewPassword is read once the modal call has returned and is shown whether the result is
        ' True or False.
        txtResult.Text = String.Format("{0}: NewPassword {1}", blnResult, dlgPassword.NewPassword)
    End Sub

End Class
