' Stand-in for the Infragistics combo editor of the namespace Infragistics.Controls.Editors,
' which can't be had here: a WPF ComboBox that also raises SelectionChanged with this
' namespace's event arguments.
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.infragistics.com/xaml", "Infragistics.Controls.Editors")>

Namespace Infragistics.Controls.Editors

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' コンボエディタ(選択が変わるたびにSelectionChangedを発生させる)
    ''' </summary>
    Public Class XamComboEditor
        Inherits ComboBox

        Public Shadows Event SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)

        Protected Overrides Sub OnSelectionChanged(ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
            MyBase.OnSelectionChanged(e)
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs)
        End Sub

    End Class

End Namespace
