' Wraps an Infragistics combo box listing 未払い科目 entries and exposes the chosen number through
' IsMiharaiKamoku. The constructor binds MiharaiKamokuComboDataSource.KamokuList as DataContext.
' The combo's SelectionChanged handler copies the chosen value into the property and re-raises the
' event to outside listeners.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Infragistics.Controls.Editors
Imports CKRBASELIBRARY

Partial Public Class ElrezoComboMiharaiKamoku

    ' 未払い科目番号
    Private _IsMiharaiKamoku As Int32

    ''' <summary>
    ''' 未払い科目番号 プロパティ
    ''' </summary>
    Public Property IsMiharaiKamoku() As Int32
        Set(ByVal value As Int32)
            ' Assigning SelectedValue keeps the combo in step with the field, so callers can
            ' preselect an entry by its number.
            _IsMiharaiKamoku = value
            xcmbMiharaiKamoku.SelectedValue = _IsMiharaiKamoku
        End Set
        Get
            Return _IsMiharaiKamoku
        End Get
    End Property

    ''' <summary>
    ''' デザイナで開いているかどうかのプロパティ
    ''' </summary>
    Private ReadOnly Property IsInDesignMode() As Boolean
        Get
            Return DesignerProperties.GetIsInDesignMode(New DependencyObject())
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        If IsInDesignMode = False Then
            ' コンボ用データソースの取得
            Dim ds As New ElrezoComboItemDataSource.MiharaiKamokuComboDataSource()
            If IsNothing(ds) = True Then
                Exit Sub
            End If

            ' コンボボックスにデータソースを設定
            Me.DataContext = ds.KamokuList
            ' An empty list leaves the combo with no selection and the field at its default of 0.
            If ds.KamokuList.Count > 0 Then
                xcmbMiharaiKamoku.SelectedIndex = 0
            End If

        End If

    End Sub

    ' スーパークラスのSelectionChangedをhiding
    Shadows Event SelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Controls.Editors.SelectionChangedEventArgs)
    Private Sub xcmbMiharaiKamoku_SelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Controls.Editors.SelectionChangedEventArgs) Handles xcmbMiharaiKamoku.SelectionChanged
        ' 科目の変更をプロパティにセット
        IsMiharaiKamoku = ElrezoFunc.CnvCInt(xcmbMiharaiKamoku.SelectedValue, 0)

        ' Listeners receive the inner combo as sender, not this control.
        RaiseEvent SelectionChanged(sender, e)
    End Sub

End Class
