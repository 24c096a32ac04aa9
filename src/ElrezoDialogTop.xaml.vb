' Code-behind for a dialog's function-key bar: an Esc button and F2 through F12 buttons defined in
' XAML as btnESC and btnF2 to btnF12. The hosting window enables or disables each key through the
' IsXxEnabled properties, sets or reads its caption through IsXxContent, and subscribes to the
' OnXxClick events, which the private Click handlers raise by passing on the button's own sender
' and arguments. Apart from IsEdited, the properties keep no state of their own; they read and
' write the buttons directly, so they work only after the constructor's InitializeComponent call
' has created those buttons. IsEdited is a stored flag, and setting it also rewrites the Esc
' caption.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Infragistics.Windows.Editors

Partial Public Class ElrezoDialogTop

#Region " ボタン活性プロパティ Is実装 "
    '活性フラグ　プロパティ関連事項
    Public Property IsEscEnabled As Boolean
        Get
            ' The enabled state lives on the button itself, so this returns whatever XAML or other
            ' code last set; there is no backing field that could fall out of step with the
            ' button.
            Return btnESC.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnESC.IsEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' The F2 to F12 properties follow the same pattern, one per button, each mapping straight onto
    ''' that button's IsEnabled.
    ''' </summary>
    Public Property IsF2Enabled As Boolean
        Get
            Return btnF2.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Disabling greys out the button and, through the guard in btnF2_Click, also keeps
            ' OnF2Click from being raised.
            btnF2.IsEnabled = value
        End Set
    End Property
    Public Property IsF3Enabled As Boolean
        Get
            Return btnF3.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF3.IsEnabled = value
        End Set
    End Property
    Public Property IsF4Enabled As Boolean
        Get
            Return btnF4.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF4.IsEnabled = value
        End Set
    End Property
    Public Property IsF5Enabled As Boolean
        Get
            Return btnF5.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF5.IsEnabled = value
        End Set
    End Property
    Public Property IsF6Enabled As Boolean
        Get
            Return btnF6.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF6.IsEnabled = value
        End Set
    End Property
    Public Property IsF7Enabled As Boolean
        Get
            Return btnF7.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF7.IsEnabled = value
        End Set
    End Property
    Public Property IsF8Enabled As Boolean
        Get
            Return btnF8.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF8.IsEnabled = value
        End Set
    End Property
    Public Property IsF9Enabled As Boolean
        Get
            Return btnF9.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF9.IsEnabled = value
        End Set
    End Property
    Public Property IsF10Enabled As Boolean
        Get
            Return btnF10.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF10.IsEnabled = value
        End Set
    End Property
    Public Property IsF11Enabled As Boolean
        Get
            Return btnF11.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF11.IsEnabled = value
        End Set
    End Property
    Public Property IsF12Enabled As Boolean
        Get
            Return btnF12.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            btnF12.IsEnabled = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Starts as False, but the Esc caption is not derived from it until the setter first runs, so
    ''' until then the button shows whatever caption the XAML gives it.
    ''' </summary>
    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(ByVal value As Boolean)
            _IsEdited = value
            ' Switches the Esc caption between cancel when edited and exit when not. Because this
            ' writes btnESC.Content directly, it overwrites any text set earlier through
            ' IsEscContent. A later IsEscContent assignment overwrites it in turn and leaves
            ' _IsEdited unchanged, so set IsEdited first when a custom caption must stick.
            If value = True Then
                btnESC.Content = "キャンセル"
            Else
                btnESC.Content = "終了"
            End If
        End Set
    End Property

#Region " ファンクションキーコンテンツテキスト Is実装 "
    'キーコンテンツ　プロパティ関連事項
    Public Property IsEscContent As String
        Get
            ' Reads the caption through ConvStr, so a null caption or non-String content, such as
            ' a UI element placed inside the button, reads back as an empty string instead of
            ' Nothing.
            Return ConvStr(btnESC.Content)
        End Get
        Set(ByVal value As String)
            ' Stores the string as the button's Content; assigning Nothing clears the caption, and
            ' the getter then returns an empty string.
            btnESC.Content = value
        End Set
    End Property
    Public Property IsF2Content As String
        Get
            Return ConvStr(btnF2.Content)
        End Get
        Set(ByVal value As String)
            btnF2.Content = value
        End Set
    End Property
    Public Property IsF3Content As String
        Get
            Return ConvStr(btnF3.Content)
        End Get
        Set(ByVal value As String)
            btnF3.Content = value
        End Set
    End Property
    Public Property IsF4Content As String
        Get
            Return ConvStr(btnF4.Content)
        End Get
        Set(ByVal value As String)
            btnF4.Content = value
        End Set
    End Property
    Public Property IsF5Content As String
        Get
            Return ConvStr(btnF5.Content)
        End Get
        Set(ByVal value As String)
            btnF5.Content = value
        End Set
    End Property
    Public Property IsF6Content As String
        Get
            Return ConvStr(btnF6.Content)
        End Get
        Set(ByVal value As String)
            btnF6.Content = value
        End Set
    End Property
    Public Property IsF7Content As String
        Get
            Return ConvStr(btnF7.Content)
        End Get
        Set(ByVal value As String)
            btnF7.Content = value
        End Set
    End Property
    Public Property IsF8Content As String
        Get
            Return ConvStr(btnF8.Content)
        End Get
        Set(ByVal value As String)
            btnF8.Content = value
        End Set
    End Property
    Public Property IsF9Content As String
        Get
            Return ConvStr(btnF9.Content)
        End Get
        Set(ByVal value As String)
            btnF9.Content = value
        End Set
    End Property
    Public Property IsF10Content As String
        Get
            Return ConvStr(btnF10.Content)
        End Get
        Set(ByVal value As String)
            btnF10.Content = value
        End Set
    End Property
    Public Property IsF11Content As String
        Get
            Return ConvStr(btnF11.Content)
        End Get
        Set(ByVal value As String)
            btnF11.Content = value
        End Set
    End Property
    Public Property IsF12Content As String
        Get
            Return ConvStr(btnF12.Content)
        End Get
        Set(ByVal value As String)
            btnF12.Content = value
        End Set
    End Property
#End Region

#Region " Functionキー処理関連 Del "
    'Function関連イベント
    Public Event OnEscClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    ''' <summary>
    ''' Each event is raised with the originating button as sender, not this control, so a handler
    ''' attached to several keys can tell them apart by comparing sender with the buttons.
    ''' </summary>
    Public Event OnF2Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF3Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF4Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF5Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF6Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF7Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF8Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF9Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF10Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF11Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event OnF12Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

#End Region


#Region " Functionキー処理　イベント Del "
    Private Sub btnESC_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnESC.Click
        ' Forwards the click only while the button is enabled, so setting IsEscEnabled to False
        ' also stops OnEscClick from being raised.
        If btnESC.IsEnabled = True Then RaiseEvent OnEscClick(sender, e)
    End Sub

    Private Sub btnF2_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF2.Click
        If btnF2.IsEnabled = True Then RaiseEvent OnF2Click(sender, e)
    End Sub

    Private Sub btnF3_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF3.Click
        RaiseEvent OnF3Click(sender, e)
    End Sub

    Private Sub btnF4_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF4.Click
        If btnF4.IsEnabled = True Then RaiseEvent OnF4Click(sender, e)
    End Sub

    Private Sub btnF5_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF5.Click
        If btnF5.IsEnabled = True Then RaiseEvent OnF5Click(sender, e)
    End Sub

    Private Sub btnF6_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF6.Click
        If btnF6.IsEnabled = True Then RaiseEvent OnF6Click(sender, e)
    End Sub

    Private Sub btnF7_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF7.Click
        If btnF7.IsEnabled = True Then RaiseEvent OnF7Click(sender, e)
    End Sub

    Private Sub btnF8_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF8.Click
        If btnF8.IsEnabled = True Then RaiseEvent OnF8Click(sender, e)
    End Sub

    Private Sub btnF9_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF9.Click
        If btnF9.IsEnabled = True Then RaiseEvent OnF9Click(sender, e)
    End Sub

    Private Sub btnF10_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF10.Click
        If btnF10.IsEnabled = True Then RaiseEvent OnF10Click(sender, e)
    End Sub

    Private Sub btnF11_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF11.Click
        If btnF11.IsEnabled = True Then RaiseEvent OnF11Click(sender, e)
    End Sub

    Private Sub btnF12_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnF12.Click
        If btnF12.IsEnabled = True Then RaiseEvent OnF12Click(sender, e)
    End Sub
#End Region

    ''' <summary>
    ''' InitializeComponent creates btnESC and btnF2 to btnF12 from the XAML; every property and
    ''' handler above dereferences those fields, so none of them may be used before this call
    ''' completes.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Turns a button's Content into text. TryCast yields Nothing for any non-String object instead
    ''' of throwing, and IsNullOrEmpty then maps Nothing to String.Empty, so callers never receive
    ''' Nothing. For example, Content "終了" returns "終了", while Content Nothing or a TextBlock
    ''' returns "".
    ''' </summary>
    Private Function ConvStr(ByVal Val As Object) As String
        Try
            Dim str As String = TryCast(Val, String)
            If String.IsNullOrEmpty(str) Then str = String.Empty
            Return str
        Catch ex As Exception
            ' Returns an empty string if the conversion throws, which keeps the guarantee that the
            ' result is never Nothing.
            Return String.Empty
        End Try
    End Function
End Class
