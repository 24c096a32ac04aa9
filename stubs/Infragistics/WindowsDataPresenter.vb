' Stand-in for the Infragistics data grid's cells of the namespace
' Infragistics.Windows.DataPresenter, which can't be had here. The grid itself is not rebuilt:
' a host creates a Cell and the CellValuePresenter that shows it with an editor.
Imports Infragistics.Windows.Editors

Namespace Infragistics.Windows.DataPresenter

    Public Class Field
        Public Property Label As Object
    End Class

    Public Class Cell
        Public Property Value As Object
        Public Property Field As Field
        Friend Presenter As CellValuePresenter
    End Class

    ''' <summary>
    ''' セルを表示する枠
    ''' </summary>
    Public Class CellValuePresenter
        Inherits ValuePresenter

        Public Sub New(ByVal p_celShown As Cell, ByVal p_edtValue As ValueEditor)
            Content = p_edtValue
            p_celShown.Presenter = Me
        End Sub

        Public Shared Function FromCell(ByVal p_celShown As Cell) As CellValuePresenter
            Return p_celShown.Presenter
        End Function

    End Class

End Namespace
