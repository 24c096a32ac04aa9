' Supplies the OK, Cancel and Delete button strip for selection dialogs. Its properties read and
' write the buttons' IsEnabled and Visibility directly, so it holds no state of its own. Each
' button's Click is forwarded as OnOkClick, OnCancelClick or OnDeleteClick for the hosting dialog
' to handle.
Imports System.Windows

Public Class ElrezoSelectDialogBottom

    ''' <summary>
    ''' OKボタンの使用可否 プロパティ
    ''' </summary>
    Public Property IsOkButtonEnabled() As Boolean
        Set(ByVal value As Boolean)
            btnOk.IsEnabled = value
        End Set
        Get
            Return btnOk.IsEnabled
        End Get
    End Property

    ''' <summary>
    ''' キャンセルボタンの使用可否 プロパティ
    ''' </summary>
    Public Property IsCancelButtonEnabled() As Boolean
        Set(ByVal value As Boolean)
            btnCancel.IsEnabled = value
        End Set
        Get
            Return btnCancel.IsEnabled
        End Get
    End Property

    ''' <summary>
    ''' 削除ボタンの使用可否 プロパティ
    ''' </summary>
    Public Property IsDeleteButtonEnabled() As Boolean
        Set(ByVal value As Boolean)
            btnDelete.IsEnabled = value
        End Set
        Get
            Return btnDelete.IsEnabled
        End Get
    End Property

    ''' <summary>
    ''' 削除ボタンの表示状態 プロパティ
    ''' </summary>
    Public Property IsDeleteButtonVisibility() As Visibility
        Set(ByVal value As Visibility)
            ' Delete is the only button whose visibility this control exposes.
            btnDelete.Visibility = value
        End Set
        Get
            Return btnDelete.Visibility
        End Get
    End Property

    ' ボタンクリックのイベント
    Public Event OnOkClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event OnCancelClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event OnDeleteClick(ByVal sender As Object, ByVal e As RoutedEventArgs)

    Public Sub New()
        InitializeComponent()

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnOk.Click
        ' The sender passed on is the clicked button itself, not this control, so handlers that
        ' inspect sender see the button.
        RaiseEvent OnOkClick(sender, e)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnCancel.Click
        RaiseEvent OnCancelClick(sender, e)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnDelete.Click
        RaiseEvent OnDeleteClick(sender, e)
    End Sub

End Class
