' Dialog footer with OK and Cancel buttons. Both enabled states are exposed as properties, and
' clicks are re-raised as OnOkClick and OnCancelClick for the host to handle. The print mode
' assigned through IsPrintMode sets the caption shown on the OK button.
Imports System.Windows
Imports System.Windows.Controls

Public Class ElrezoPrintDialogBottom
    Inherits UserControl

#Region " プロパティ(Public) "

    Public Property IsOkButtonEnabled As Boolean
        Get
            Return btnOk.IsEnabled
        End Get
        Set(value As Boolean)
            btnOk.IsEnabled = value
        End Set
    End Property

    Public Property IsCancelButtonEnabled As Boolean
        Get
            Return btnCancel.IsEnabled
        End Get
        Set(value As Boolean)
            btnCancel.IsEnabled = value
        End Set
    End Property

    Private _IsPrintMode As CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE
    Public Property IsPrintMode As CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE
        Get
            Return _IsPrintMode
        End Get
        Set(value As CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE)

            ' The mode is stored before the caption changes. A value outside the listed cases is
            ' still stored but leaves the caption as it was, and eConfim and ePreviewEx share the
            ' same confirm caption.
            _IsPrintMode = value
            Select Case value

                Case CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE.ePrint
                    btnOk.Content = " 印　刷 "

                Case CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE.ePreview
                    btnOk.Content = "プレビュー"

                Case CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE.eConfim,
                     CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE.ePreviewEx
                    btnOk.Content = " 確　定 "

                Case CKRBASELIBRARY.ElrezoDefinition.ENM_PRINT_MODE.eFile
                    btnOk.Content = " 出　力 "

            End Select

        End Set
    End Property

#End Region

#Region " Eventイベント定義 "
    Public Event OnOkClick(sender As Object, e As RoutedEventArgs)
    Public Event OnCancelClick(sender As Object, e As RoutedEventArgs)
#End Region

#Region " クラス共通 "

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region " Button制御 "

    ''' <summary>
    ''' The sender passed on is the button itself, so handlers receive btnOk rather than this
    ''' control.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs) Handles btnOk.Click
        RaiseEvent OnOkClick(sender, e)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        RaiseEvent OnCancelClick(sender, e)
    End Sub

#End Region

End Class
