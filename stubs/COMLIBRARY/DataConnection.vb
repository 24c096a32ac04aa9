' Stand-in for the maker's COMLIBRARY, which can't be had here: a SQL Server connection over
' System.Data.SqlClient with the members that DORVAVEX calls.
Imports System.Data.SqlClient

''' <summary>
''' DB接続クラス
''' </summary>
Public Class DataConnection
    Implements IDisposable

    Private ReadOnly m_conSql As SqlConnection
    Private m_trnSql As SqlTransaction

    Public Sub New(ByVal p_strConnectionString As String)
        m_conSql = New SqlConnection(p_strConnectionString)
    End Sub

    Public Sub Open()
        m_conSql.Open()
    End Sub

    ''' <summary>
    ''' 接続を閉じる(開いたままのトランザクションはロールバックされる)
    ''' </summary>
    Public Sub Close()
        m_trnSql = Nothing
        m_conSql.Close()
    End Sub

    Public Function ExecuteReader(ByVal p_strSql As String) As SqlDataReader
        Return New SqlCommand(p_strSql, m_conSql, m_trnSql).ExecuteReader()
    End Function

    ''' <summary>
    ''' スキーマ付きでデータを取得する(p_blnWithKeyがTrueなら主キー情報も付ける)
    ''' 接続が閉じていれば、取得の間だけ開く
    ''' </summary>
    Public Function GetTableSchema(ByVal p_strSql As String, ByVal p_blnWithKey As Boolean) As DataTable
        Return Fill(New SqlCommand(p_strSql, m_conSql, m_trnSql),
                    If(p_blnWithKey, MissingSchemaAction.AddWithKey, MissingSchemaAction.Add))
    End Function

    ''' <summary>
    ''' データを取得する(値はパラメータで渡す)
    ''' 接続が閉じていれば、取得の間だけ開く
    ''' </summary>
    Public Function GetDataTable(ByVal p_strSql As String, ByVal ParamArray p_prmValues() As SqlParameter) As DataTable
        Dim cmdSql As New SqlCommand(p_strSql, m_conSql, m_trnSql)
        cmdSql.Parameters.AddRange(p_prmValues)
        Return Fill(cmdSql, MissingSchemaAction.Add)
    End Function

    Private Function Fill(ByVal p_cmdSql As SqlCommand, ByVal p_enmAction As MissingSchemaAction) As DataTable
        Dim tbl As New DataTable
        Using adpSql As New SqlDataAdapter(p_cmdSql)
            adpSql.MissingSchemaAction = p_enmAction
            adpSql.Fill(tbl)
        End Using
        Return tbl
    End Function

    Public Sub BeginTransaction()
        m_trnSql = m_conSql.BeginTransaction()
    End Sub

    Public Function ExecuteNonQuery(ByVal p_strSql As String) As Integer
        Return New SqlCommand(p_strSql, m_conSql, m_trnSql).ExecuteNonQuery()
    End Function

    Public Sub CommitTransaction()
        m_trnSql.Commit()
        m_trnSql = Nothing
    End Sub

    ''' <summary>
    ''' 開いているトランザクションをロールバックする(なければ、またはサーバーが終えていれば何もしない)
    ''' </summary>
    Public Sub RollbackTransaction()
        If m_trnSql Is Nothing Then Return
        If m_trnSql.Connection IsNot Nothing Then m_trnSql.Rollback()
        m_trnSql = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        m_conSql.Dispose()
    End Sub

End Class
