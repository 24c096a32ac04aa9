Namespace ElrezoComboItemDataSource
Public Class ComboItems

    ''' <summary>
    ''' 表示文字列
    ''' </summary>
    Public Property DisplayMember As String

    ''' <summary>
    ''' 選択値(科目番号、処理月の月数)
    ''' </summary>
    Public Property SelectedValue As Integer

End Class

End Namespace
