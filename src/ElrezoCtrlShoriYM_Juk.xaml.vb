' Wraps a combo box for choosing the processing month and keeps that choice in step with the 現在月数
' column of the JF000 row whose ID is 1. On Loaded it binds JukiShoriYmComboDataSource.ShoriYMList
' as DataContext and reads JF000 to preselect the stored month. Each later selection change copies
' the value into IsShoriMonth. When the value differs from the stored one, it is written back to
' JF000 inside a transaction, and SelectionChanged is then re-raised.
Imports System.Windows
Imports System.Windows.Controls
Imports COMLIBRARY
Imports CKRBASELIBRARY
Imports Infragistics.Controls.Editors
Imports System.ComponentModel

Public Class ElrezoCtrlShoriYM_Juk
    ' 処理ＹＭモード(0:年月 1:年度 2:月 で区別)
    Private _IsCtrlMode As Int32
    ''' <summary>
    ''' 処理ＹＭモード プロパティ
    ''' </summary>
    Public Property IsCtrlMode() As Int32
        Set(ByVal value As Int32)
            _IsCtrlMode = value
        End Set
        Get
            Return _IsCtrlMode
        End Get
    End Property

    ' 処理月
    Private _IsShoriMonth As Int32

    Public Property IsShoriMonth() As Int32
        Set(ByVal value As Int32)
            _IsShoriMonth = value
            xcmbShoriYM.SelectedValue = _IsShoriMonth
        End Set
        Get
            Return _IsShoriMonth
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

    End Sub

    ''' <summary>
    ''' This runs on Loaded, not in the constructor. WPF can raise Loaded again when the control
    ''' re-enters the visual tree, which repeats the binding and the JF000 read.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If IsInDesignMode = False Then
            ' コンボ用データソースの取得
            Dim ds As New ElrezoComboItemDataSource.JukiShoriYmComboDataSource()
            If IsNothing(ds) = True Then
                Exit Sub
            End If

            ' コンボボックスにデータソースを設定
            Me.DataContext = ds.ShoriYMList

            ' 初期表示の処理月を設定
            SetInitialShoriMonth()

        End If
    End Sub

    ' スーパークラスのSelectionChangedをhiding
    Shadows Event SelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Controls.Editors.SelectionChangedEventArgs)
    ''' <summary>
    ''' SetInitialShoriMonth sets IsShoriMonth, which assigns SelectedValue. If that raises this
    ''' handler, UpdateShoriMonth finds the stored month equal and writes nothing.
    ''' </summary>
    Private Sub xcmbShoriYM_SelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Controls.Editors.SelectionChangedEventArgs) Handles xcmbShoriYM.SelectionChanged
        ' 年月の変更をプロパティにセット
        IsShoriMonth = ElrezoFunc.CnvCInt(xcmbShoriYM.SelectedValue, 0)

        ' JF000の現在月数を変更
        UpdateShoriMonth()

        RaiseEvent SelectionChanged(sender, e)
    End Sub

    ' 初期表示の処理月をセット
    Private Sub SetInitialShoriMonth()
        ' データコネクション
        Dim con As New DataConnection(CKRBASELIBRARY.ELREZOConnectionInfo.ConnectionStringJuk)
        Dim sql As String
        Dim iShoriMonth As Integer

        Try
            iShoriMonth = 0

            ' 初期表示の処理月は事業所マスタから取得する
            If IsNothing(con) = True Then
                Exit Sub
            End If
            sql = String.Format("SELECT * FROM JF000 WHERE ID={0}", 1)

            ' With several rows the last one wins. With none, iShoriMonth stays 0 and the combo
            ' keeps the selection it already has.
            For Each r As DataRow In con.GetTableSchema(sql, True).Rows()
                iShoriMonth = ElrezoFunc.CnvCInt(r.Item("現在月数"), 0)
            Next
            ' A stored 現在月数 of 0 never overwrites the selection.
            If iShoriMonth <> 0 Then
                IsShoriMonth = iShoriMonth
            End If

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        Finally
            con.Dispose()
        End Try

    End Sub

    ' JF000の現在月数を更新
    Private Sub UpdateShoriMonth()
        ' データコネクション
        Dim con As New DataConnection(CKRBASELIBRARY.ELREZOConnectionInfo.ConnectionStringJuk)
        Dim sql As String
        Dim jf000Table As DataTable

        Try
            con.Open()

            sql = String.Format("SELECT * FROM JF000 WHERE ID={0}", 1)
            jf000Table = con.GetTableSchema(sql, True)

            For Each r As DataRow In jf000Table.Rows()
                ' Example: JF000 holds 4. Picking 4 exits here with no write. Picking 5 updates
                ' the row and builds UPDATE JF000 SET 現在月数=5 WHERE ID=1. Exit Sub still runs the
                ' Finally block, so the connection is closed.
                If IsShoriMonth = ElrezoFunc.CnvCInt(r.Item("現在月数"), 0) Then
                    Exit Sub
                End If
                ' A selection of 0 is never written back.
                If IsShoriMonth = 0 Then
                    Exit Sub
                End If
                r.Item("現在月数") = IsShoriMonth
                sql = String.Format("UPDATE JF000 SET {0}={1} WHERE ID={2}", "現在月数", IsShoriMonth, 1)
            Next

            ' 処理月を更新する
            con.BeginTransaction()

            con.ExecuteNonQuery(sql)

            ' コミット
            con.CommitTransaction()

        Catch ex As Exception
            con.RollbackTransaction()
            ElrezoMessage.ShowErrorMessage(ex, "")
        Finally
            con.Close()
        End Try
    End Sub

End Class
