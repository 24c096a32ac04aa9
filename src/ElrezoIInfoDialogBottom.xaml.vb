' Wraps a single OK button as a reusable dialog footer: its enabled state is exposed as a
' property, and its clicks are re-raised as OnOkClick so the hosting dialog can react without
' touching the button directly.
Imports System.Windows
Imports System.Windows.Controls

Public Class ElrezoIInfoDialogBottom
    Inherits UserControl

#Region "プロパティ(Public)"
    Public Property IsOkButtonEnabled As Boolean
        Get
            Return btnOk.IsEnabled
        End Get
        Set(value As Boolean)
            btnOk.IsEnabled = value
        End Set
    End Property
#End Region

#Region " Eventイベント定義 "
    Public Event OnOkClick(sender As Object, e As RoutedEventArgs)
#End Region

#Region " クラス共通 "

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region " OK button "
    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs) Handles btnOk.Click
        RaiseEvent OnOkClick(sender, e)
    End Sub
#End Region

End Class
