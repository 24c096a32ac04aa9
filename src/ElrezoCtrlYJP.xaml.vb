' Provides a WPF user control that edits a year through two Infragistics combos: an era combo and
' a year-within-era combo, kept in step with the two-way bindable Y dependency property. The
' constructor loads the era date ranges from table CF000 and fills the era list. Picking an era
' rebuilds the year list, and picking a year writes the era's ConvValue plus the year number into
' Y. A change to Y runs OnYmdChanged, which turns Y into 31 December of that year, finds the era
' containing it and sets both combos. The guard flags and YDate are Shared, so every instance of
' the control uses the same copies.
Imports System.Windows
Imports System.Collections.ObjectModel
Imports CKRBASELIBRARY.ElrezoFunc
Imports COMLIBRARY
Imports Infragistics.Windows.Editors

Public Class ElrezoCtrlYJP

    Private ELREZOObj As New CKRBASELIBRARY.ElrezoInit

    ''' <summary>
    ''' Era ranges read from CF000 by the constructor. They stay Nothing if the query fails, and
    ''' then OnYmdChanged skips the era lookup.
    ''' </summary>
    Private m_dtbCF000 As DataTable

    ''' <summary>
    ''' True while OnYmdChanged sets the combos. The year handler then returns at once instead of
    ''' writing Y back and re-entering OnYmdChanged.
    ''' </summary>
    Private Shared Property IsInitialCombo As Boolean

    ''' <summary>
    ''' True only while the year handler itself writes "0" into Y. This tells OnYmdChanged to leave
    ''' the era the user just picked instead of clearing both combos.
    ''' </summary>
    Private Shared Property IsYBindingChanged As Boolean
    ''' <summary>
    ''' 年号オブジェクト　西暦年に対する2桁の数値を設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly YProperty As DependencyProperty =
        DependencyProperty.Register("Y", GetType(String), GetType(ElrezoCtrlYJP),
        New FrameworkPropertyMetadata("0", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnYmdChanged))

    ''' <summary>
    ''' 年号オブジェクト　西暦年に対する2桁の数値を取得 ※未設定の場合「0」が返されます！
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Y As String
        Get
            Return CnvCStr(GetValue(YProperty), "")
        End Get
        Set(value As String)
            SetValue(YProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' 年号オブジェクトの値が変わったときのイベント
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnYmdChanged(d As System.Windows.DependencyObject, e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim myctrl As ElrezoCtrlYJP = CType(d, ElrezoCtrlYJP)

        '元号カスタムOBJを設定/更新をする
        'Yの値にしたがって年月値を変更する
        Dim intYMD As Integer = CnvCInt(myctrl.Y, 0) * 10000 + 1231

        IsInitialCombo = True
        Dim DateYMD As DateTime
        If DateTime.TryParse(String.Format("{0:0000/00/00}", intYMD), DateYMD) Then
            YDate = DateYMD

            'コンボボックスの初期値設定
            '年号値
            If Not IsNothing(myctrl.m_dtbCF000) Then
                For Each myrow As DataRow In myctrl.m_dtbCF000.Rows

                    ' Each row holds up to five eras as start/end pairs of yyyyMMdd integers, and
                    ' the first pair containing the date wins. Exit For leaves only this loop, so
                    ' a later row that also matches sets the era again.
                    For i As Integer = 1 To 5
                        If intYMD >= CnvCInt(myrow(String.Format("年号{0}西暦日付範囲開始年月日", i)), 0) AndAlso
                            intYMD <= CnvCInt(myrow(String.Format("年号{0}西暦日付範囲終了年月日", i)), 0) Then
                            ' Setting the era raises xcmbNengo_SelectedItemChanged, which rebuilds
                            ' the year list before the year is set below.
                            myctrl.xcmbNengo.Value = i
                            Exit For
                        End If
                    Next

                Next
            End If

            '年(印字年値)
            myctrl.xcmbYear.Value = Year
        ElseIf CnvCInt(myctrl.Y, 0) = 0 AndAlso Not ElrezoCtrlYJP.IsYBindingChanged Then


            YDate = DateTime.MinValue
            myctrl.xcmbNengo.Value = 0
            myctrl.xcmbYear.Value = 0
        End If
        IsInitialCombo = False
    End Sub

    ''' <summary>
    ''' DisplayMember is the shown text. SelectedValue is the year within the era, 0 for "--".
    ''' ExVal1 is the number written to Y.
    ''' </summary>
    Public Class YComboItems
        Public Property DisplayMember As String
        Public Property SelectedValue As Integer
        Public Property ExVal1 As Integer
    End Class

    ''' <summary>
    ''' Backing date for Year, written only by OnYmdChanged and shared by all instances.
    ''' </summary>
    Private Shared Property _YDate As Date
    Private Shared Property YDate As Date
        Set(value As Date)
            _YDate = value
        End Set
        Get

            Return _YDate
        End Get
    End Property


    Public Shared ReadOnly Property Year As Integer
        Get
            Return YDate.Year
        End Get
    End Property

    ''' <summary>
    ''' CF000 is read before InitializeComponent, so m_dtbCF000 is loaded before any change of Y can
    ''' reach OnYmdChanged.
    ''' </summary>
    Sub New()

        ' この呼び出しは、WPF デザイナで必要です。
        GetCF000()
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim cs As New ElrezoComboItemDataSource.NengoComboDataSource
        xcmbNengo.ItemsSource = cs.NengoList
    End Sub

    ''' <summary>
    ''' Selecting "--" runs the year handler unless the guard is set. That handler writes "0" with
    ''' IsYBindingChanged set, so the new era is kept.
    ''' </summary>
    Private Sub xcmbNengo_SelectedItemChanged(sender As Object, e As System.Windows.RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbNengo.SelectedItemChanged
        Try
            SetYearList()
            xcmbYear.SelectedIndex = 0
        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

    End Sub

    Private Sub xcmbYMD_SelectedItemChanged(sender As Object, e As System.Windows.RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbYear.SelectedItemChanged
        Try
            If ElrezoCtrlYJP.IsInitialCombo Then
                e.Handled = False
                Return
            End If

            Dim obj As XamComboEditor = CType(sender, XamComboEditor)

            If obj.SelectedIndex = -1 Then
                'データコンテクストが変わったタイミングなどでSelectedIndex->-1になる場合の処理
                obj.SelectedIndex = 0
            End If


            '折り返しイベントのSUBからSelectedItemを取り出す
            Dim selectedItem As YComboItems
            Select Case True
                Case obj.Equals(xcmbNengo)
                    xcmbYear.SelectedIndex = 0
                Case obj.Equals(xcmbYear)
            End Select
            selectedItem = TryCast(xcmbYear.SelectedItem, YComboItems)

            '数値項目単位で処理に振り分ける制御
            If xcmbNengo.SelectedIndex > 0 AndAlso
               xcmbYear.SelectedIndex > 0 Then
                Y = String.Format("{0:0000}", selectedItem.ExVal1)
            Else
                ElrezoCtrlYJP.IsYBindingChanged = True
                Y = "0"
                ElrezoCtrlYJP.IsYBindingChanged = False
            End If

        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")

        End Try

    End Sub

    ''' <summary>
    ''' Returns False after showing the error if the query throws, or quietly if no table comes
    ''' back. The constructor ignores the result.
    ''' </summary>
    Private Function GetCF000() As Boolean
        Try
            Dim dac As New DataConnection(CKRBASELIBRARY.ELREZOConnectionInfo.ConnectionStringCom)
            Dim sScm As String = "SELECT * FROM CF000 WHERE ID=1"

            m_dtbCF000 = dac.GetDataTable(sScm)
            If IsNothing(m_dtbCF000) Then Return False

            Return True

        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

    End Function

    Private Function SetYearList() As Boolean
        Try
            Dim YearList As New ObservableCollection(Of YComboItems)

            Dim selectedItem As ElrezoComboItemDataSource.NengoComboItems =
                TryCast(xcmbNengo.SelectedItem, ElrezoComboItemDataSource.NengoComboItems)

            xcmbYear.ItemsSource = Nothing
            Dim loopsu As Integer

            If Not IsNothing(selectedItem) Then
                ' Era length in years counted from the yyyyMMdd years of both ends. Example:
                ' StartDay 19890108 and EndDay 20190430 give 2019 - 1989 + 1 = 31 entries.
                loopsu = CnvCInt(Math.Floor(selectedItem.EndDay / 10000) - Math.Floor(selectedItem.StartDay / 10000) + 1, 0)


                ' A count of zero, below zero or above 99 is replaced by 30.
                If loopsu <= 0 OrElse loopsu > 99 Then loopsu = 30

            End If


            Dim cmbyobj As New YComboItems With {.DisplayMember = "--", .SelectedValue = 0}
            YearList.Add(cmbyobj)


            ' With no era selected, loopsu stays 0 and the list holds only "--". This keeps
            ' selectedItem from being read while it is Nothing.
            For i As Integer = 1 To loopsu
                cmbyobj = New YComboItems With {.DisplayMember = i.ToString, .SelectedValue = i,
                            .ExVal1 = selectedItem.ConvValue + i}
                YearList.Add(cmbyobj)
            Next

            xcmbYear.ItemsSource = YearList



            Return True
        Catch ex As Exception
            ' Errors here return False without a message, unlike the event handlers.
            Return False
        End Try
    End Function


End Class
