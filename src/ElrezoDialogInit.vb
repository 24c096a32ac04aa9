' Opens the text-edit dialog ElrezoDialogContentEdit and hands back what the user typed. The
' string overload does the work: it passes text, tooltip, length and title to the dialog and, on
' OK, writes the result into its ByRef text. The two Cell overloads gather the cell's text and a
' title. They take the tooltip and length either from the cell's XamTextEditor or from an explicit
' length. Each then calls the string overload and writes the edited text back into the cell. Every
' overload returns False on cancel and on any exception alike.
Imports System.Windows
Imports CKRBASELIBRARY.ElrezoFunc
Imports COMLIBRARY
Imports Infragistics.Windows.Editors
Imports Infragistics.Windows.DataPresenter

''' <summary>
''' ElrezoDialogの初期化クラス
''' </summary>
Public Class ElrezoDialogInit

    ''' <summary>
    ''' 文字編集ダイアログを開く
    ''' </summary>
    ''' <param name="p_strText">編集テキスト</param>
    ''' <returns>編集実行結果(True:実行完了 False:実行中断)</returns>
    Public Shared Function OpenContentEditDialog(ByRef p_strText As String,
                                Optional ByVal p_strToolTip As String = "",
                                Optional ByVal p_intLength As Integer = 0,
                                Optional ByVal p_strTitle As String = "",
                                Optional ByRef p_wndOwner As System.Windows.Window = Nothing) As Boolean

        Try
            Dim blnResult As Boolean = False

            ' A new dialog is built for every call, so no state carries over between edits.
            Dim dlgContentEdit As New ElrezoDialogContentEdit

            If Not IsNothing(p_wndOwner) Then
                dlgContentEdit.Owner = p_wndOwner
            End If

            ' Empty or Nothing text leaves the dialog's own starting EditValue untouched.
            If Not String.IsNullOrEmpty(p_strText) Then
                dlgContentEdit.EditValue = p_strText
            Else
                'Nothingの場合での制御を入れる必要なし

            End If

            dlgContentEdit.EditToolTip = p_strToolTip
            dlgContentEdit.EditLength = p_intLength
            dlgContentEdit.AdditionalTitle = p_strTitle

            ' ShowDialog returns a nullable Boolean, and only True counts as OK. False or Nothing
            ' leaves p_strText unchanged.
            If dlgContentEdit.ShowDialog = True Then
                p_strText = dlgContentEdit.EditValue
                blnResult = True
            Else
                'OK以外を押された場合
                'なにもしない
            End If

            Return blnResult
        Catch ex As Exception
            ' An exception gives the same False as a cancel, so callers cannot tell the two apart.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' 文字編集ダイアログを開く
    ''' </summary>
    ''' <param name="p_celSubject">編集する対象のセル(※Length制約を設けたTextBoxであること)</param>
    ''' <param name="p_wndOwner">呼び出し元ウィンドウオブジェクト</param>
    ''' <returns>編集実行結果(True:実行完了 False:実行中断)</returns>
    Public Shared Function OpenContentEditDialog(ByRef p_celSubject As Infragistics.Windows.DataPresenter.Cell,
                                        Optional ByRef p_wndOwner As Windows.Window = Nothing,
                                        Optional ByVal p_blnTitleAdd As Boolean = False,
                                        Optional ByVal p_strTitle As String = "") As Boolean

        Try
            Dim blnResult As Boolean = False

            Dim strEditText As String = String.Empty 'ダイアログへ渡す初期表示テキスト
            Dim strTitle As String = String.Empty 'ダイアログのタイトル
            Dim strToolTip As String = String.Empty 'ダイアログのツールチップ(項目の説明文)

            '編集テキスト、ツールチップ、最大文字数の取得
            If Not IsNothing(p_celSubject.Value) AndAlso Not String.IsNullOrEmpty(p_celSubject.Value.ToString) Then
                strEditText = p_celSubject.Value.ToString
            End If

            If p_blnTitleAdd Then
                ' With p_blnTitleAdd the field's label replaces p_strTitle. A field with no label
                ' throws, and so returns False.
                strTitle = p_celSubject.Field.Label.ToString
            Else
                strTitle = p_strTitle
            End If

            Dim intLength As Integer '最大文字数
            ' The tooltip and length limit are read from the XamTextEditor that presents this
            ' cell. A cell not shown by that editor opens with no tooltip and no limit.
            Dim txtEditor As Infragistics.Windows.Editors.XamTextEditor = TryCast(Infragistics.Windows.DataPresenter.CellValuePresenter.FromCell(p_celSubject)?.Editor, Infragistics.Windows.Editors.XamTextEditor)
            ' With on a Nothing reference is allowed here. Members are only read after the
            ' IsNothing tests, because AndAlso and OrElse stop early.
            With txtEditor

                'ツールチップ
                If Not IsNothing(txtEditor) AndAlso Not IsNothing(.ToolTip) AndAlso Not String.IsNullOrEmpty(.ToolTip.ToString) Then
                    strToolTip = .ToolTip.ToString
                End If

                '最大文字数
                If IsNothing(txtEditor) OrElse IsNothing(.ValueConstraint) OrElse String.IsNullOrEmpty(.ValueConstraint.MaxLength.ToString) Then
                    '文字制約がなければ「0」
                    intLength = 0
                Else
                    '文字制約がある場合
                    intLength = .ValueConstraint.MaxLength
                End If

            End With

            ' The gathered values go to the string overload, and the owner passes through
            ' unchanged.
            If OpenContentEditDialog(strEditText, strToolTip, intLength, strTitle, p_wndOwner) Then
                ' The cell changes only on OK, and it receives the edited text as a String.
                p_celSubject.Value = strEditText
                blnResult = True
            Else
                'Cancel時の処理はなし
            End If

            Return blnResult
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 文字編集ダイアログを開く
    ''' </summary>
    ''' <param name="p_celSubject">編集する対象のセル(※Length制約を設けたTextBoxであること)</param>
    ''' <param name="p_wndOwner">呼び出し元ウィンドウオブジェクト</param>
    ''' <returns>編集実行結果(True:実行完了 False:実行中断)</returns>
    Public Shared Function OpenContentEditDialog(ByRef p_celSubject As Infragistics.Windows.DataPresenter.Cell,
                                        p_intLength As Integer,
                                        Optional ByRef p_wndOwner As Windows.Window = Nothing,
                                        Optional ByVal p_blnTitleAdd As Boolean = False,
                                        Optional ByVal p_strTitle As String = "") As Boolean

        Try
            Dim blnResult As Boolean = False

            Dim strEditText As String = String.Empty 'ダイアログへ渡す初期表示テキスト
            Dim strTitle As String = String.Empty 'ダイアログのタイトル
            Dim strToolTip As String = String.Empty 'ダイアログのツールチップ(項目の説明文)

            '編集テキスト、ツールチップ、最大文字数の取得
            If Not IsNothing(p_celSubject.Value) AndAlso Not String.IsNullOrEmpty(p_celSubject.Value.ToString) Then
                strEditText = p_celSubject.Value.ToString
            End If

            If p_blnTitleAdd Then
                ' A field with no label makes this line throw, and the method returns False
                ' without opening the dialog.
                strTitle = p_celSubject.Field.Label.ToString
            Else
                strTitle = p_strTitle
            End If

            ' Unlike the other Cell overload, the length comes from the caller and the tooltip is
            ' generated from it. Example: 20 yields a tooltip stating a 20-character input range.
            ' A length of 0 or less gives no tooltip and is still passed on as the limit.
            If p_intLength > 0 Then
                strToolTip = String.Format("[入力範囲] {0}文字", p_intLength)
            End If

            If OpenContentEditDialog(strEditText, strToolTip, p_intLength, strTitle, p_wndOwner) Then
                ' The cell changes only on OK, as in the overload above.
                p_celSubject.Value = strEditText
                blnResult = True
            Else
                'Cancel時の処理はなし
            End If

            Return blnResult
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
