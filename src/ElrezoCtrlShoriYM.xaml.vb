' Lets the user pick a processing month and keeps it stored per mode in row ID 1 of KF02. On load
' outside the designer, the combo is bound to the KeiriShoriYmComboDataSource list and the stored
' month for the current IsCtrlMode is selected. Each later selection is saved back when
' IsShoriMonthUpdate is True and then re-raised as SelectionChanged. IsCtrlMode must be set before
' the control loads, because it chooses the column that is both read and written.
Imports System.ComponentModel
Imports System.Windows
Imports Infragistics.Controls
Imports CKRBASELIBRARY
Imports COMLIBRARY
Imports DORVAVEX.ElrezoComboItemDataSource
Imports Microsoft.Win32
''' <summary>
''' ElrezoCtrlShoriYM.xaml の相互作用ロジック
''' </summary>
Partial Public Class ElrezoCtrlShoriYM
    ''' <summary>
    ''' コントロールモード
    ''' </summary>
    Public Property IsCtrlMode As Integer

    ''' <summary>
    ''' ２桁の処理月
    ''' </summary>
    Public Property IsShoriMonth As Integer
        Get
            Return _IsShoriMonth
        End Get
        Set(ByVal value As Integer)
            _IsShoriMonth = value
            ' Assigning the property from code also moves the combo's visible selection.
            xcmbShoriYM.SelectedValue = _IsShoriMonth

        End Set
    End Property
    ''' <summary>
    ''' When False, a selection still updates IsShoriMonth and raises the event, but nothing is
    ''' saved and the title is left as it is.
    ''' </summary>
    Public Property IsShoriMonthUpdate As Boolean = True
    Private _IsShoriMonth As Integer

    Public Event SelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Controls.Editors.SelectionChangedEventArgs)

    Private Sub xcmbShoriYM_SelectionChanged(sender As Object, e As Infragistics.Controls.Editors.SelectionChangedEventArgs) Handles xcmbShoriYM.SelectionChanged

        ' A null or unconvertible selection becomes 0, which UpdateShoriMonth treats as nothing to
        ' save.
        IsShoriMonth = ElrezoFunc.CnvCInt(xcmbShoriYM.SelectedValue, 0)
        If IsShoriMonthUpdate = True Then
            UpdateShoriMonth()
            lblTitle.Visibility = Visibility.Visible
        End If
        RaiseEvent SelectionChanged(sender, e)
    End Sub
    Private ReadOnly Property IsInDesignMode As Boolean
        Get
            ' Testing a fresh DependencyObject keeps database access out of designer rendering.
            Return DesignerProperties.GetIsInDesignMode(New DependencyObject())
        End Get
    End Property

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If (IsInDesignMode = False) Then
            Dim ShoriSelect As KeiriShoriYmComboDataSource
            ShoriSelect = New KeiriShoriYmComboDataSource
            If IsNothing(ShoriSelect) = False Then
                Me.DataContext = ShoriSelect.ShoriYMList
                SetInitialShoriMonth()
            End If

        End If

    End Sub
    Private Sub SetInitialShoriMonth()
        Dim conKei As DataConnection
        conKei = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
        Try
            Dim Shori As Integer = 0
            If IsNothing(conKei) = True Then
                Return
            End If
            Dim sqlstring As String
            sqlstring = String.Format("SELECT * FROM KF02 WHERE ID={0}", 1)
            Dim tbl As DataTable
            tbl = conKei.GetTableSchema(sqlstring, True)
            Dim row As DataRow
            Dim Columnname As String
            For Each row In tbl.Rows
                ' Mode 10 uses 予定原価月数; any other mode n uses 現在月数システムn, so mode 3 reads 現在月数システム3.
                Select Case IsCtrlMode
                    Case 10
                        Columnname = "予定原価月数"
                    Case Else
                        Columnname = String.Format("現在月数システム{0}", IsCtrlMode)
                End Select
                Shori = ElrezoFunc.CnvCInt(row(Columnname), 0)
            Next
            ' A stored 0, or no row at all, keeps the current selection.
            If Shori <> 0 Then
                IsShoriMonth = Shori
            End If

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        Finally
            conKei.Dispose()
        End Try

    End Sub
    Private Sub UpdateShoriMonth()
        Dim conKei As DataConnection
        conKei = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
        Try
            conKei.Open()
            Dim sqlstring As String
            sqlstring = String.Format("SELECT * FROM KF02 WHERE ID={0}", 1)
            Dim tbl As DataTable
            tbl = conKei.GetTableSchema(sqlstring, True)
            Dim row As DataRow
            Dim Columnname As String
            For Each row In tbl.Rows

                Select Case IsCtrlMode
                    Case 10
                        Columnname = "予定原価月数"
                    Case Else
                        Columnname = String.Format("現在月数システム{0}", IsCtrlMode)
                End Select

                ' Nothing is written when the stored month already equals the selection or no
                ' month is chosen. The early Return skips the transaction, but Finally still
                ' closes the connection.
                If IsShoriMonth = ElrezoFunc.CnvCInt(row(Columnname), 0) OrElse IsShoriMonth = 0 Then
                    Return
                End If

                row(Columnname) = IsShoriMonth
                ' The column name and month are formatted directly into the statement, which runs
                ' after the loop inside a transaction.
                sqlstring = String.Format("UPDATE KF02 SET {0}={1} WHERE ID={2}", Columnname, IsShoriMonth, 1)
            Next

            conKei.BeginTransaction()
            conKei.ExecuteNonQuery(sqlstring)
            conKei.CommitTransaction()
        Catch e As Exception
            ' Any failure during the update is rolled back before the error is shown.
            conKei.RollbackTransaction()
            ElrezoMessage.ShowErrorMessage(e, "")
        Finally
            conKei.Close()
        End Try

    End Sub


End Class
