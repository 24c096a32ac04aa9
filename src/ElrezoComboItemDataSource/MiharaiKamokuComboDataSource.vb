Imports CKRBASELIBRARY
Imports COMLIBRARY
Imports System.Collections.ObjectModel

Namespace ElrezoComboItemDataSource
''' <summary>
''' The list is loaded in the constructor, so creating an instance queries KF03 at once and needs
''' ELREZOConnectionInfo.ConnectionStringKei set beforehand.
''' </summary>
Public Class MiharaiKamokuComboDataSource

    ''' <summary>
    ''' 未払科目コンボリスト(読込に失敗した場合は空のまま)
    ''' </summary>
    Public Property KamokuList As New ObservableCollection(Of ComboItems)

    Public Sub New()
        SetKamokuList()
    End Sub

    ''' <summary>
    ''' 未払科目リストの作成(KF03を科目番号順に読む)
    ''' </summary>
    Private Sub SetKamokuList()
        ' Rows are gathered in a local collection first, so a failure part-way through the read
        ' does not leave a partly filled KamokuList.
        Dim listKamoku As New ObservableCollection(Of ComboItems)
        Try
            Using conKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
                For Each row As DataRow In conKei.GetDataTable("SELECT 科目番号, 科目名称 FROM KF03 ORDER BY 科目番号").Rows
                    listKamoku.Add(New ComboItems With {
                        .SelectedValue = ElrezoFunc.CnvCInt(row("科目番号"), 0),
                        .DisplayMember = ElrezoFunc.CnvCStr(row("科目名称"), "")
                    })
                Next
            End Using
            ' KamokuList is replaced only after the whole read has succeeded; on any exception it
            ' keeps the empty collection it was initialised with.
            KamokuList = listKamoku
        Catch ex As Exception
            ' The error is shown to the user and not rethrown, so the constructor still returns
            ' normally, with an empty list.
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub
End Class

End Namespace
