' Footer bar for an edit dialog with an information text and OK and Cancel buttons. Each button
' click is forwarded unchanged as OnOkClick or OnCancelClick for the hosting dialog to act on.
' IsNewValue records whether the record is new and switches the OK caption between the
' new-registration and update labels.
Imports System.Windows
Imports System.Windows.Controls
Imports CKRBASELIBRARY

Public Class ElrezoDialogBottom

    ''' <summary>
    ''' Only a flag; the button caption is changed solely by the IsNewValue setter, so it keeps its
    ''' markup caption until that setter runs.
    ''' </summary>
    Private _IsNewValue As Boolean = False
    ''' <summary>
    ''' Write-only: the shown text cannot be read back through this control.
    ''' </summary>
    Public WriteOnly Property IsInfoText As String
        Set(value As String)
            txtInfo.Text = value
        End Set
    End Property
    Public Property IsOkButtonEnabled As Boolean
        Get
            Return btnOk.IsEnabled
        End Get
        Set(value As Boolean)
            btnOk.IsEnabled = value
        End Set
    End Property
    Public Property IsCancelButtonEnabled As Boolean
        Get
            Return btnCancel.IsEnabled
        End Get
        Set(value As Boolean)
            btnCancel.IsEnabled = value
        End Set
    End Property
    Public Property IsNewValue As Boolean
        Get
            Return _IsNewValue
        End Get
        Set(value As Boolean)
            _IsNewValue = value
            ' Setting the same value again simply rewrites the same caption.
            If (value) Then
                btnOk.Content = "新規登録"
            Else
                btnOk.Content = "更　新"
            End If
        End Set
    End Property

    Public Event OnOkClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event OnCancelClick(ByVal sender As Object, ByVal e As RoutedEventArgs)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs) Handles btnOk.Click
        RaiseEvent OnOkClick(sender, e)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        RaiseEvent OnCancelClick(sender, e)
    End Sub

End Class
