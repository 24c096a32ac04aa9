' Single-value edit dialog. The caller sets EditValue, EditToolTip, EditLength and AdditionalTitle
' before showing it, and Loaded applies them to the edit box and title. Confirming writes the
' edited text back to EditValue and sets DialogResult to True. Cancel and Escape close with
' DialogResult False, so the caller should read EditValue only after a True result.
Imports System.Windows
Imports System.Windows.Input


Imports CKRBASELIBRARY
Imports COMWINDOW


Public Class ElrezoDialogContentEdit
    Inherits ComDialog

    Public Property EditValue As String
    Public Property EditToolTip As String
    Public Property EditLength As Integer
    Public Property AdditionalTitle As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ElrezoDialogContentEdit_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            Dim BaseTitle As String = Me.Title      'Windowクラスの元々のタイトル
            If String.IsNullOrEmpty(AdditionalTitle) = False Then
                ' Example: a title of "Edit" with AdditionalTitle "Memo" becomes "Edit  - Memo -".
                Me.Title = BaseTitle & String.Format("  - {0} -", AdditionalTitle)
            End If

            If (String.IsNullOrEmpty(EditToolTip) = False) Then
                xtxtEdit.ToolTip = EditToolTip
                xtxtStsText.Text = EditToolTip
            End If
            ' These properties are read only here, so changing them after the dialog has loaded
            ' has no effect.
            xtxtEdit.ValueConstraint.MaxLength = EditLength
            xtxtEdit.Value = ElrezoFunc.CnvCStr(EditValue, "")
            ' The layout pass runs before Focus and SelectAll, so the edit box takes focus with
            ' its whole text selected and typing replaces it.
            Me.UpdateLayout()
            xtxtEdit.Focus()
            xtxtEdit.SelectAll()

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
            ' On any setup failure the dialog closes as cancelled, so the caller never receives a
            ' half-initialised value.
            Me.DialogResult = False
            Me.Close()
        End Try

    End Sub

    Private Sub btnEnter_Click(sender As Object, e As RoutedEventArgs) Handles xbtnEnter.Click
        Try
            ' Set before the value is read; if reading throws, the Catch overwrites it with False,
            ' and the Finally closes the dialog in both cases.
            Me.DialogResult = True

            ' Both Nothing and empty text become "", so after a confirm EditValue is never
            ' Nothing.
            If xtxtEdit.Value Is Nothing OrElse String.IsNullOrEmpty(xtxtEdit.Value.ToString()) Then
                Me.EditValue = ""
            Else
                Me.EditValue = xtxtEdit.Value.ToString()
            End If

        Catch ex As Exception
            Me.DialogResult = False
            ElrezoMessage.ShowErrorMessage(ex, "")
        Finally
            Me.Close()                  '画面を閉じる処理
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles xbtnCancel.Click
        Me.DialogResult = False
        Me.Close()                  '画面を閉じる処理

    End Sub
    Private Sub DialogPreviewKeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs)
        Try
            Select Case e.Key
                ' Escape cancels in the same way as the cancel button; other keys pass through
                ' unchanged.
                Case Key.Escape
                    Me.DialogResult = False
                    Me.Close()
            End Select
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

End Class
