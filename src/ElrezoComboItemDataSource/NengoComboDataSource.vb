' Loads the era-name choices for a combo box from the single CF000 row with ID 1 when the object
' is constructed. The list begins with a "--" entry whose values are all zero, followed by up to
' five eras read from numbered column groups, highest number first. Each entry is stored as a
' NengoComboItems record.
Imports CKRBASELIBRARY.ElrezoFunc
Imports CKRBASELIBRARY.ELREZOConnectionInfo
Imports CKRBASELIBRARY
Imports System.Data.SqlClient
Imports COMLIBRARY
Imports System.Collections.ObjectModel

Namespace ElrezoComboItemDataSource
Public Class NengoComboDataSource

    ''' <summary>
    ''' DB接続クラス
    ''' </summary>
    Dim m_conCmn As DataConnection

    ''' <summary>
    ''' 年号コンボリスト
    ''' </summary>
    Public Property NengoList As ObservableCollection(Of NengoComboItems)

    Public Sub New()
        '接続情報セット
        m_conCmn = New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        SetNengoList()
    End Sub

    ''' <summary>
    ''' 年号リストの作成
    ''' </summary>
    Private Sub SetNengoList()
        Dim listNengo As ObservableCollection(Of NengoComboItems)
        Dim itemNengo As NengoComboItems
        Try

            listNengo = New ObservableCollection(Of NengoComboItems)
            m_conCmn.Open()
            Try
                '年号データを取得する
                Using datareader As SqlDataReader = m_conCmn.ExecuteReader("SELECT * FROM CF000 WHERE ID=1")
                    ' The "--" entry is added only when the query returns rows, so an empty table
                    ' yields an empty list.
                    If datareader.HasRows = True Then
                        '未選択の場合の項目
                        itemNengo = New NengoComboItems
                        itemNengo.SelectValue = 0
                        itemNengo.NengoName = "--"
                        itemNengo.ConvValue = 0
                        itemNengo.StartDay = 0
                        itemNengo.EndDay = 0
                        listNengo.Add(itemNengo)
                        While datareader.Read
                            ' Counting down from 5 puts the highest-numbered era first, and slots
                            ' with a null or empty name are skipped. For example, if only slots 1
                            ' and 2 have names, the list is "--", 2, 1.
                            For intNengoNo As Integer = 5 To 1 Step -1
                                If String.IsNullOrEmpty(CnvCStr(datareader(String.Format("年号{0}年号名称", intNengoNo)), "")) = False Then
                                    itemNengo = New NengoComboItems
                                    ' The slot number is the selected value, so 0 belongs only to
                                    ' the "--" entry.
                                    itemNengo.SelectValue = intNengoNo
                                    itemNengo.NengoName = CnvCStr(datareader(String.Format("年号{0}年号名称", intNengoNo)), "")
                                    itemNengo.ConvValue = CnvCInt(datareader(String.Format("年号{0}西暦変換数値", intNengoNo)), 0)
                                    itemNengo.StartDay = CnvCInt(datareader(String.Format("年号{0}西暦日付範囲開始年月日", intNengoNo)), 0)
                                    itemNengo.EndDay = CnvCInt(datareader(String.Format("年号{0}西暦日付範囲終了年月日", intNengoNo)), 0)
                                    listNengo.Add(itemNengo)
                                End If
                            Next
                        End While
                    End If
                End Using
            Finally
                ' The connection is closed here even when reading fails, before the outer Catch
                ' shows the error.
                m_conCmn.Close()
            End Try
            ' The list is assigned only after reading finishes, so bindings never see a partly
            ' built list.
            NengoList = listNengo
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub
End Class

End Namespace
Namespace ElrezoComboItemDataSource
Public Class NengoComboItems

    Public Property SelectValue As Integer
    Public Property NengoName As String
    Public Property ConvValue As Integer
    Public Property StartDay As Integer
    Public Property EndDay As Integer

End Class

End Namespace
