' Password-change dialog: the caller sets OldPassword before showing it. On OK, the entered old
' password must equal OldPassword and the new password must equal its confirmation; only then is
' NewPassword set and the dialog closed with DialogResult True. Cancel closes without setting
' either. Exceptions in both button handlers are caught and shown as error messages instead of
' propagating.
Imports System.Windows

Public Class ElrezoPasswordDaialog

    Friend _OldPassword As String
    Public Property OldPassword() As String
        Get
            Return _OldPassword
        End Get
        Set(value As String)
            _OldPassword = value
        End Set
    End Property

    Friend _NewPassword As String
    Public Property NewPassword() As String
        Get
            Return _NewPassword
        End Get
        Set(value As String)
            _NewPassword = value
        End Set
    End Property

    Private pwChanges As Integer = 0

#Region " クラス共通 "

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region " Buttonクリックイベント "
    Private Sub elrezoDialogButton_OnOkClick(sender As Object, e As RoutedEventArgs) Handles elrezoDialogButton.OnOkClick
        Try
            If CheckInputs() Then
                ' NewPassword is assigned only after both checks pass, so a rejected or cancelled
                ' dialog leaves it at its previous value.
                NewPassword = xtxtPassword.Password
                ' This True is the value ShowDialog hands back to the caller as the success
                ' signal.
                Me.DialogResult = True
                CloseDialog()
            End If
        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    Private Sub elrezoDialogButton_OnCancelClick(sender As Object, e As RoutedEventArgs) Handles elrezoDialogButton.OnCancelClick
        Try
            CloseDialog()
        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

#End Region

#Region " 入力値チェック "
    Private Function CheckInputs() As Boolean

        ' Checks run in order and stop at the first failure, which moves focus to the offending
        ' box and shows an informational message. The old-password entry is checked against the
        ' caller's OldPassword first, then the new password against its confirmation.
        If xtxtZenkaiPw.Password <> OldPassword Then
            xtxtZenkaiPw.Focus()
            CKRBASELIBRARY.ElrezoMessage.ShowInfomation("前回設定パスワードが間違っています。")
            Return False
        End If

        If (xtxtPassword.Password <> xtxtKakninPw.Password) Then
            xtxtPassword.Focus()
            CKRBASELIBRARY.ElrezoMessage.ShowInfomation("システムパスワードと入力確認が一致しません。" & vbCrLf & "もう一度入力してください。")
            Return False
        End If

        Return True
    End Function
#End Region

#Region " UI制御関数 "
    ''' <summary>
    ''' Closes only when IsClose is True, which is the default both callers rely on.
    ''' </summary>
    Private Sub CloseDialog(Optional IsClose As Boolean = True)
        If IsClose = True Then
            Me.Close()
        End If
    End Sub
#End Region

#Region " 値変更フラグ制御関数 "

    Private Sub PasswordChangedHandler(sender As Object, args As RoutedEventArgs)
        pwChanges += 1
    End Sub

#End Region

End Class
