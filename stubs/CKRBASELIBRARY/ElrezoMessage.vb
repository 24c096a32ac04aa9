' Stand-in for the maker's CKRBASELIBRARY, which can't be had here: messages shown in WPF's
' MessageBox.
Imports System.Windows

''' <summary>
''' メッセージ表示
''' </summary>
Public Class ElrezoMessage

    ''' <summary>
    ''' エラーメッセージを表示する
    ''' </summary>
    Public Shared Sub ShowErrorMessage(ByVal p_ex As Exception, ByVal p_strTitle As String)
        MessageBox.Show(p_ex.Message, p_strTitle, MessageBoxButton.OK, MessageBoxImage.Error)
    End Sub

    ''' <summary>
    ''' 情報メッセージを表示する
    ''' </summary>
    Public Shared Sub ShowInfomation(ByVal p_strText As String)
        MessageBox.Show(p_strText, "", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

End Class
