Imports CKRBASELIBRARY
Imports COMLIBRARY
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ElrezoComboItemDataSource
''' <summary>
''' 処理月コンボのデータソース(期首から12か月)
''' </summary>
Public MustInherit Class ShoriYmComboDataSource

    ''' <summary>
    ''' 処理月コンボリスト(読込に失敗した場合は空のまま)
    ''' </summary>
    Public Property ShoriYMList As New ObservableCollection(Of ComboItems)

    ''' <param name="p_strConnectionString">接続文字列</param>
    ''' <param name="p_strTable">期首年月(yyyymm)をID=1の行に持つテーブル</param>
    Protected Sub New(ByVal p_strConnectionString As String, ByVal p_strTable As String)
        ' The query runs during construction, so each New of a derived class hits the database and
        ' shows any error before the instance is returned.
        SetShoriYMList(p_strConnectionString, p_strTable)
    End Sub

    ''' <summary>
    ''' 処理月リストの作成(値は月数1～12、表示は期首年月から数えた年月。例: 期首202404の12は2025年3月)
    ''' </summary>
    Private Sub SetShoriYMList(ByVal p_strConnectionString As String, ByVal p_strTable As String)
        Dim listShoriYM As New ObservableCollection(Of ComboItems)
        Try
            Using con As New DataConnection(p_strConnectionString)
                ' The table name is formatted into the SQL text because an identifier cannot be
                ' passed as a parameter; only the ID value goes in as @ID.
                Dim sql As String = String.Format("SELECT 期首年月 FROM {0} WHERE ID=@ID", p_strTable)
                ' Each row that matches ID 1 adds twelve entries, so no matching row leaves the
                ' list empty.
                For Each row As DataRow In con.GetDataTable(sql, New SqlParameter("@ID", 1)).Rows
                    Dim intKishu As Integer = ElrezoFunc.CnvCInt(row("期首年月"), 0)
                    ' 期首年月 is split as yyyymm, so 202404 \ 100 = 2024 and 202404 Mod 100 = 4 give
                    ' 2024-04-01. A month part outside 1–12, such as the 13 in 202413, makes this
                    ' Date constructor throw, and the Catch below reports it.
                    Dim dtKishu As New Date(intKishu \ 100, intKishu Mod 100, 1)
                    For intMonth As Integer = 1 To 12
                        ' The offset intMonth - 1 makes value 1 the opening month itself. With a
                        ' start of 2024-04, value 1 gives 2024年4月 and value 10 gives AddMonths(9),
                        ' which is 2025年1月, so the year rolls over.
                        Dim dtShori As Date = dtKishu.AddMonths(intMonth - 1)
                        listShoriYM.Add(New ComboItems With {
                            .SelectedValue = intMonth,
                            .DisplayMember = String.Format("{0}年{1}月", dtShori.Year, dtShori.Month)
                        })
                    Next
                Next
            End Using
            ' The list is assigned only after every row has been processed, so a failure keeps the
            ' empty initial list.
            ShoriYMList = listShoriYM
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub
End Class

''' <summary>
''' KF02の処理月
''' </summary>
Public Class KeiriShoriYmComboDataSource
    Inherits ShoriYmComboDataSource

    Public Sub New()
        ' KF02 is read through the Kei connection string, which must be set before this class is
        ' created.
        MyBase.New(ELREZOConnectionInfo.ConnectionStringKei, "KF02")
    End Sub
End Class

''' <summary>
''' JF000の処理月
''' </summary>
Public Class JukiShoriYmComboDataSource
    Inherits ShoriYmComboDataSource

    Public Sub New()
        ' JF000 is read through the Juk connection string, which must be set before this class is
        ' created.
        MyBase.New(ELREZOConnectionInfo.ConnectionStringJuk, "JF000")
    End Sub
End Class

End Namespace
