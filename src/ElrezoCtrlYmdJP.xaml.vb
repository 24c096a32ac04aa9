' Provides a WPF control that picks a date as four combo boxes (Japanese era, era year, month and
' day) and exposes it through the two-way bindable Ymd string in yyyyMMdd form, where "0" means no
' date. Writing Ymd runs OnYmdChanged, which finds the era in the CF000 row loaded at construction
' and pushes values into the combos. User selections run xcmbYMD_SelectedItemChanged, which resets
' the lower combos and writes Ymd back. Two shared flags stop these two paths from triggering each
' other. SetYearList rebuilds the year items when the era changes, and SetDayList rebuilds the day
' items when the year or month changes.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports CKRBASELIBRARY
Partial Public Class ElrezoCtrlYmdJP

#Region " 年月日コンボコントロールの未来日付設定チェックボックス用変数 "
    Dim ELREZOObj As ElrezoInit = New ElrezoInit
    ''' <summary>
    ''' Filled by GetCF000 in the constructor before the combos exist. If the load fails it stays
    ''' Nothing, and OnYmdChanged then skips the era lookup.
    ''' </summary>
    Dim m_dtbCF000 As DataTable

#End Region

#Region "年月日コンボボックス変更中フラグ"
    ''' <summary>
    ''' True only while OnYmdChanged is writing combo values, so the selection handler ignores those
    ''' changes instead of writing Ymd again. Being Shared, one flag serves every instance of the
    ''' control.
    ''' </summary>
    Private Shared Property IsInitialCombo As Boolean = False
#End Region

#Region "年月日バインディングプロパティの初期設定変更有無"
    ''' <summary>
    ''' Set by the selection handler around its own write of "0", so that OnYmdChanged keeps the
    ''' user's partial selection instead of clearing every combo.
    ''' </summary>
    Private Shared Property IsYmdBindingChanged As Boolean = False

#End Region

#Region "年月日バインディング用変数"
    ''' <summary>
    ''' Defaults to "0" and binds two-way unless the binding says otherwise, so values the control
    ''' writes flow back to the bound source.
    ''' </summary>
    Public Shared ReadOnly YmdProperty As DependencyProperty = DependencyProperty.Register("Ymd", GetType(String), GetType(ElrezoCtrlYmdJP), New FrameworkPropertyMetadata("0", System.Windows.FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnYmdChanged))
#End Region

#Region "年月日変更処理"
    Private Shared Sub OnYmdChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        '年月日の設定が変更された時に呼び出される処理

        Dim YmdDtl As ElrezoCtrlYmdJP = d
        ' A value that does not convert to a number becomes 0, which the date parse below rejects.
        Dim iYmd As Integer = ElrezoFunc.CnvCInt(YmdDtl.Ymd, 0)
        Dim dt As DateTime
        Dim iLoop As Integer

        IsInitialCombo = True


        ' The custom numeric format inserts literal slashes, so 20240305 becomes "2024/03/05". The
        ' value 0 becomes "0000/00/00", which fails to parse and takes the Else branch.
        If DateTime.TryParse(String.Format("{0:0000/00/00}", iYmd), dt) Then 'バインディングした値を日付フォーマット(yyyy/mm/dd)へ変換
            YmdDate = dt

            If Not IsNothing(YmdDtl.m_dtbCF000) Then
                For Each dr As DataRow In YmdDtl.m_dtbCF000.Rows
                    ' Checks the five era columns in order against the whole yyyyMMdd number. The
                    ' first range containing the date sets the era combo's value to that column
                    ' number, and Exit For leaves only this inner loop.
                    For iLoop = 1 To 5
                        If ElrezoFunc.CnvCInt(dr(String.Format("年号{0}西暦日付範囲開始年月日", iLoop)), 0) <= iYmd AndAlso ElrezoFunc.CnvCInt(dr(String.Format("年号{0}西暦日付範囲終了年月日", iLoop)), 0) >= iYmd Then
                            YmdDtl.xcmbNengo.Value = iLoop
                            Exit For
                        End If
                    Next
                Next
            End If
            YmdDtl.xcmbYear.Value = Year
            YmdDtl.xcmbMonth.Value = Month
            ' The day list is rebuilt after the year and month are set, so the day value is chosen
            ' from the right month length.
            YmdDtl.SetDayList()
            YmdDtl.xcmbDay.Value = Day

        Else
            ' Clears the combos only for a "0" that comes from outside the control. The handler's
            ' own "0" arrives with IsYmdBindingChanged set and leaves the combos alone.
            If iYmd = 0 AndAlso IsYmdBindingChanged = False Then
                YmdDate = [DateTime].MinValue
                YmdDtl.xcmbNengo.Value = 0
                YmdDtl.xcmbYear.Value = 0
                YmdDtl.xcmbMonth.Value = 0
                YmdDtl.xcmbDay.Value = 0
            End If
        End If

        IsInitialCombo = False

    End Sub

#End Region

#Region "年月日 日付変数"
    Private Shared Property _YmdDate As DateTime
    ''' <summary>
    ''' Shared by all instances. Year, Month and Day below read from this value, which OnYmdChanged
    ''' last set.
    ''' </summary>
    Private Shared Property YmdDate As DateTime
        Get
            Return _YmdDate
        End Get
        Set(value As DateTime)
            _YmdDate = value
        End Set
    End Property

    Public Shared ReadOnly Property Year As Integer
        Get
            Return YmdDate.Year
        End Get
    End Property

    Public Shared ReadOnly Property Month As Integer
        Get
            Return YmdDate.Month
        End Get
    End Property

    Public Shared ReadOnly Property Day As Integer
        Get
            Return YmdDate.Day
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Item type for the year, month and day combos. Index 0 always holds a "--" placeholder with
    ''' value 0. For year items, ExVal1 holds the Western year, and SetDayList and the Ymd string
    ''' use it.
    ''' </summary>
    Public Class YmdComboItems
        Public Property DisplayMember As String
        Public Property SelectedValue As Integer
        Public Property ExVal1 As Integer
    End Class

    Public Property Ymd As String
        Get
            ' An unset or null value reads back as an empty string.
            Return ElrezoFunc.CnvCStr(GetValue(YmdProperty), "")

        End Get
        Set(value As String)
            SetValue(YmdProperty, value)
        End Set
    End Property


    '''<summary>
    ''' 省略のデフォルト指定
    '''</summary>
    Private Const DefaultShortFormat As Boolean = False

    Private _IsShortFormat As Boolean = DefaultShortFormat
    <DefaultValue(DefaultShortFormat)> _
    Public Property IsShortFormat As Boolean
        Get
            Return _IsShortFormat
        End Get

        Set(ByVal value As Boolean)
            _IsShortFormat = value

            ' Only a True value changes the layout: the year and month labels become "/", the day
            ' label collapses and the combo margins tighten. Setting False does not restore these.
            If value = True Then
                lblYear.Content = "/"
                lblMonth.Content = "/"
                lblDay.Content = String.Empty
                lblDay.Visibility = Visibility.Collapsed

                Dim newMargin As New Thickness(0, 1, 0, 1)
                xcmbYear.Margin = newMargin
                xcmbMonth.Margin = newMargin
                xcmbDay.Margin = newMargin

            End If

        End Set
    End Property



    ''' <summary>
    ''' CF000 is loaded before InitializeComponent. With no year or month selected yet, the first
    ''' day list has 31 entries.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        GetCF000()

        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim data As ElrezoComboItemDataSource.NengoComboDataSource
        data = New ElrezoComboItemDataSource.NengoComboDataSource
        xcmbNengo.ItemsSource = data.NengoList

        SetMonthList()
        SetDayList()

    End Sub

    Private Sub xcmbNengo_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbNengo.SelectedItemChanged
        Try
            ' Setting index 0 selects the year placeholder. If the combo raises a change event for
            ' this, the year handler also resets month and day.
            SetYearList()
            xcmbYear.SelectedIndex = 0
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    Private Sub xcmbYMD_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbYear.SelectedItemChanged, xcmbMonth.SelectedItemChanged, xcmbDay.SelectedItemChanged
        Try
            Dim YearVal As YmdComboItems
            Dim MonthVal As YmdComboItems
            Dim DayVal As YmdComboItems

            ' Leaves at once while OnYmdChanged is filling the combos, so the bound value is not
            ' rewritten halfway through.
            If IsInitialCombo = True Then
                e.Handled = False
                Exit Sub
            End If

            Dim baseCmb As Infragistics.Windows.Editors.XamComboEditor = sender

            ' Index -1 means nothing is selected, so the combo falls back to the "--" placeholder.
            If baseCmb.SelectedIndex = -1 Then  'コンボボックスが範囲外であれば初期化
                baseCmb.SelectedIndex = 0
            End If

            Select Case True
                Case baseCmb.Equals(xcmbNengo)
                    SetDayList()
                    Me.xcmbYear.SelectedIndex = 0
                    Me.xcmbMonth.SelectedIndex = 0
                    Me.xcmbDay.SelectedIndex = 0

                ' A higher-level change can alter the month length, so the day list is rebuilt and
                ' the lower combos go back to their placeholders.
                Case baseCmb.Equals(xcmbYear)
                    SetDayList()
                    Me.xcmbMonth.SelectedIndex = 0
                    Me.xcmbDay.SelectedIndex = 0

                Case baseCmb.Equals(xcmbMonth)
                    SetDayList()
                    Me.xcmbDay.SelectedIndex = 0

                Case baseCmb.Equals(xcmbDay)

            End Select

            YearVal = TryCast(Me.xcmbYear.SelectedItem, YmdComboItems)
            MonthVal = TryCast(Me.xcmbMonth.SelectedItem, YmdComboItems)
            DayVal = TryCast(Me.xcmbDay.SelectedItem, YmdComboItems)
            ' Index 0 is the placeholder, so a date is written only when all four combos hold real
            ' choices. For example, ExVal1 2020, month 3 and day 5 give "20200305".
            If Me.xcmbNengo.SelectedIndex > 0 AndAlso Me.xcmbYear.SelectedIndex > 0 AndAlso Me.xcmbMonth.SelectedIndex > 0 AndAlso Me.xcmbDay.SelectedIndex > 0 Then

                Ymd = String.Format("{0:0000}{1:00}{2:00}", YearVal.ExVal1, MonthVal.SelectedValue, DayVal.SelectedValue)
            Else
                IsYmdBindingChanged = True
                Ymd = "0"
                IsYmdBindingChanged = False
            End If

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    Private Function GetCF000() As Boolean
        Try
            Dim o_DB As COMLIBRARY.DataConnection = New COMLIBRARY.DataConnection(CKRBASELIBRARY.ELREZOConnectionInfo.ConnectionStringCom)
            Dim sql As String
            ' Only the row with ID 1 is read. OnYmdChanged looks for era range columns in it.
            sql = "SELECT * FROM CF000 WHERE ID=1"
            m_dtbCF000 = o_DB.GetDataTable(sql)

            If IsNothing(m_dtbCF000) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try
    End Function

    Private Function SetYearList() As Boolean '年コンボの値をリストから作り直す
        Try
            Dim YearList As ObservableCollection(Of YmdComboItems) = New ObservableCollection(Of YmdComboItems)

            Dim SelectedNengo As ElrezoComboItemDataSource.NengoComboItems
            Dim YearVal As YmdComboItems
            SelectedNengo = TryCast(Me.xcmbNengo.SelectedItem, ElrezoComboItemDataSource.NengoComboItems)
            Me.xcmbYear.ItemsSource = Nothing

            Dim DispYear As Integer
            If Not IsNothing(SelectedNengo) Then
                ' The span counts Western years between the era's start and end yyyyMMdd values.
                ' For example, 19890108 to 20190430 gives 2019 - 1989 + 1 = 31 items. Results of 0
                ' or less, or above 99, are shown as 99.
                DispYear = ElrezoFunc.CnvCInt(Math.Floor(SelectedNengo.EndDay / 10000) - Math.Floor(SelectedNengo.StartDay / 10000) + 1, 0)
                If DispYear <= 0 OrElse DispYear > 99 Then
                    DispYear = 99
                End If

            End If

            YearVal = New YmdComboItems With {
                .DisplayMember = "--",
                .SelectedValue = 0
            }
            YearList.Add(YearVal)
            ' With no era selected DispYear stays 0, so only the placeholder is added and
            ' SelectedNengo is never used.
            For i As Integer = 1 To DispYear    '年のコンボ選択を作る
                YearVal = New YmdComboItems With {
                    .DisplayMember = i.ToString,
                    .SelectedValue = i,
                    .ExVal1 = SelectedNengo.ConvValue + i
                    }
                YearList.Add(YearVal)
            Next i

            Me.xcmbYear.ItemsSource = YearList
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function SetMonthList() As Boolean 'コンボ値を作る
        Try
            Dim MonthList As List(Of YmdComboItems) = New List(Of YmdComboItems)
            Dim MonthVal As YmdComboItems

            MonthVal = New YmdComboItems With {
                .DisplayMember = "--",
                .SelectedValue = 0
            }
            MonthList.Add(MonthVal)
            For i As Integer = 1 To 12      '月のコンボ選択を作る
                MonthVal = New YmdComboItems
                MonthVal.DisplayMember = i.ToString
                MonthVal.SelectedValue = i
                MonthList.Add(MonthVal)
            Next i
            Me.xcmbMonth.ItemsSource = MonthList
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function SetDayList() As Boolean '日付コンボ値を作る(月により日数が異なるため、その都度作り直し)
        Try
            Dim DayList As List(Of YmdComboItems) = New List(Of YmdComboItems)
            Dim DayVal As YmdComboItems
            Dim DayNum As Integer = 31
            Dim Wr As Date
            Dim SelectedYear As YmdComboItems
            Dim SelectedMonth As YmdComboItems
            SelectedYear = TryCast(Me.xcmbYear.SelectedItem, YmdComboItems)
            SelectedMonth = TryCast(Me.xcmbMonth.SelectedItem, YmdComboItems)

            If (Not SelectedYear Is Nothing) AndAlso (Not SelectedMonth Is Nothing) Then
                ' Moving to January 1 plus the month number and then back one day gives the
                ' month's last day. For February 2024 that is March 1 minus a day, so 29. Month 0
                ' gives December 31, so 31. A year placeholder with ExVal1 0 makes the Date
                ' constructor throw, so the method returns False and the old day list remains.
                Wr = New Date(SelectedYear.ExVal1, 1, 1).AddMonths(SelectedMonth.SelectedValue)
                Wr = Wr.AddDays(-1)
                DayNum = Wr.Day
            End If


            DayVal = New YmdComboItems With {
                .DisplayMember = "--",
                .SelectedValue = 0
            }
            DayList.Add(DayVal)
            For i As Integer = 1 To DayNum     '日のコンボ選択を作る
                DayVal = New YmdComboItems
                DayVal.DisplayMember = i.ToString
                DayVal.SelectedValue = i
                DayList.Add(DayVal)
            Next
            Me.xcmbDay.ItemsSource = DayList

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
