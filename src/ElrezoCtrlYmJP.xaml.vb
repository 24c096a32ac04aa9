' A WPF user control that edits a year and month as three combo editors (era, year within the era,
' month) and exposes the result as the two-way bindable Ym string in yyyyMM form. The constructor
' loads row ID=1 of CF000 for era date ranges, fills the era combo and the month list. When Ym
' changes from outside, OnYmdChanged parses it, picks the era whose range holds the month's first
' day and sets the combos, with IsInitialCombo muting the selection handler. When the user picks a
' year or month, the handler writes Ym back, or "0" while any combo shows "--". The flags and the
' parsed date are Shared, so every instance of the control shares them.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports DORVAVEX.ElrezoComboItemDataSource
Imports Infragistics.Windows.Editors

Public Class ElrezoCtrlYmJP
    Inherits UserControl

    Dim ELREZOObj As New CKRBASELIBRARY.ElrezoInit
    ''' <summary>
    ''' Holds the CF000 row whose columns give start and end yyyyMMdd values for eras 1 to 5; it
    ''' stays Nothing if loading fails.
    ''' </summary>
    Dim m_dtbCF000 As DataTable


    ''' <summary>
    ''' Defaults to "0", which the control uses for an empty selection, and binds two-way so handler
    ''' writes reach the bound source.
    ''' </summary>
    Public Shared ReadOnly YmdProperty As DependencyProperty =
            DependencyProperty.Register(
                    "Ym",
                    GetType(String),
                    GetType(ElrezoCtrlYmJP),
                    New FrameworkPropertyMetadata(
                            "0",
                            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnYmdChanged)))

    Private Shared Property IsInitialCombo As Boolean
    Private Shared Property IsYmdBindingChanged As Boolean

    Public Property Ym As String
        Get
            Return CKRBASELIBRARY.ElrezoFunc.CnvCStr(GetValue(YmdProperty), "")
        End Get
        Set(ByVal value As String)
            SetValue(YmdProperty, value)
        End Set
    End Property

    Private Shared Sub OnYmdChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        Dim myctrl As ElrezoCtrlYmJP = CType(d, ElrezoCtrlYmJP)

        ' For example, "202403" becomes 202403; the "0000/00" format puts a literal slash in,
        ' giving "2024/03". For 0 the text is "0000/00", which fails to parse and falls to the
        ' reset branch.
        Dim iYmd As Integer = CKRBASELIBRARY.ElrezoFunc.CnvCInt(myctrl.Ym, 0)
        IsInitialCombo = True

        Dim parsedDate As Date
        If Date.TryParse(String.Format("{0:0000/00}", iYmd), parsedDate) Then
            YmdDate = parsedDate
            If Not IsNothing(myctrl.m_dtbCF000) Then
                For Each drv As DataRow In myctrl.m_dtbCF000.Rows
                    For i As Integer = 1 To 5
                        ' 202403 becomes 20240301, the month's first day, so a month is matched to
                        ' the era in force on day 1. Exit For leaves only the loop over eras.
                        If (iYmd * 100 + 1) >= CKRBASELIBRARY.ElrezoFunc.CnvCInt(drv($"年号{i}西暦日付範囲開始年月日"), 0) AndAlso
                           (iYmd * 100 + 1) <= CKRBASELIBRARY.ElrezoFunc.CnvCInt(drv($"年号{i}西暦日付範囲終了年月日"), 0) Then
                            myctrl.xcmbNengo.Value = i
                            Exit For
                        End If
                    Next
                Next
            End If
            myctrl.xcmbYear.Value = Year
            myctrl.xcmbMonth.Value = Month

        Else
            ' IsYmdBindingChanged is True only while the handler itself writes "0", so the user's
            ' partial selection is not wiped back to "--".
            If (iYmd = 0) AndAlso (IsYmdBindingChanged = False) Then
                YmdDate = Nothing
                myctrl.xcmbNengo.Value = 0
                myctrl.xcmbYear.Value = 0
                myctrl.xcmbMonth.Value = 0
            End If
        End If
        IsInitialCombo = False
    End Sub

    ''' <summary>
    ''' Shared backing value, so the last parsed date is common to all instances.
    ''' </summary>
    Private Shared Property _YmdDate As Date
    Private Shared Property YmdDate As Date
        Get
            Return _YmdDate
        End Get
        Set(value As Date)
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


    Public Sub New()

        ' Runs before any binding can call OnYmdChanged, which needs the era ranges to choose the
        ' era.
        GetCF000()

        InitializeComponent()
        Dim nengoCombo As New ElrezoComboItemDataSource.NengoComboDataSource
        xcmbNengo.ItemsSource = nengoCombo.NengoList

        SetMonthList()
    End Sub

    Private Sub xcmbNengo_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbNengo.SelectedItemChanged
        Try
            SetYearList()
            ' Resets the year to "--", whose own change event then clears Ym.
            xcmbYear.SelectedIndex = 0
        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

    End Sub

    Private Sub xcmbYMD_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles xcmbYear.SelectedItemChanged, xcmbMonth.SelectedItemChanged
        Try
            ' Set while OnYmdChanged assigns combo values, so those assignments do not write Ym
            ' back and loop through the binding.
            If IsInitialCombo = True Then
                e.Handled = False
                Exit Sub
            End If

            Dim ctl As XamComboEditor = CType(sender, XamComboEditor)


            ' An empty selection is treated as "--".
            If ctl.SelectedIndex = -1 Then
                ctl.SelectedIndex = 0
            End If
            Select Case True
                Case ctl.Equals(xcmbNengo)
                    xcmbYear.SelectedIndex = 0
                    xcmbMonth.SelectedIndex = 0
                Case ctl.Equals(xcmbYear)
                    ' Picking a year clears the month, so Ym stays "0" until a month is chosen as
                    ' well.
                    xcmbMonth.SelectedIndex = 0
                Case ctl.Equals(xcmbMonth)
                    'No Operator.
            End Select

            Dim itmYear As YmdComboItems = TryCast(xcmbYear.SelectedItem, YmdComboItems)
            Dim itmMonth As YmdComboItems = TryCast(xcmbMonth.SelectedItem, YmdComboItems)

            If xcmbNengo.SelectedIndex > 0 AndAlso xcmbYear.SelectedIndex > 0 AndAlso xcmbMonth.SelectedIndex > 0 Then
                ' If the era's ConvValue were 2018, year item 6 gives ExVal1 2024 and month 3
                ' gives "202403".
                Ym = String.Format("{0:0000}{1:00}", itmYear.ExVal1, itmMonth.SelectedValue)
            Else
                IsYmdBindingChanged = True
                Ym = "0"
                IsYmdBindingChanged = False
            End If

        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub


    Private Function GetCF000() As Boolean

        Try
            Dim dtb As New COMLIBRARY.DataConnection(CKRBASELIBRARY.ELREZOConnectionInfo.ConnectionStringCom)
            Dim sqlText As String = "SELECT * FROM CF000 WHERE ID=1"
            m_dtbCF000 = dtb.GetDataTable(sqlText)

            If IsNothing(m_dtbCF000) Then
                Return False
            End If
            Return True

        Catch ex As Exception
            CKRBASELIBRARY.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try


    End Function

    Private Function SetYearList() As Boolean
        Try
            Dim cmbItem As New ObservableCollection(Of YmdComboItems)

            Dim itmNengo As NengoComboItems = TryCast(xcmbNengo.SelectedItem, NengoComboItems)

            xcmbYear.ItemsSource = Nothing

            Dim iItemCnt As Integer
            If IsNothing(itmNengo) = False Then
                ' Counts calendar years the era spans, e.g. StartDay 20190501 and EndDay 20991231
                ' give 2099 - 2019 + 1 = 81. A count outside 1 to 99 falls back to 30. With no era
                ' selected the count stays 0 and only "--" is listed, so ConvValue is never read.
                iItemCnt = CKRBASELIBRARY.ElrezoFunc.CnvCInt(Math.Floor(itmNengo.EndDay / 10000) - Math.Floor(itmNengo.StartDay / 10000) + 1, 0)

                If (iItemCnt <= 0) OrElse (iItemCnt > 99) Then
                    'Err..span failed.
                    iItemCnt = 30
                End If
            End If

            ' Index 0 is always the "--" entry, which the handler tests with SelectedIndex > 0.
            Dim itm As New YmdComboItems() With {.DisplayMember = "--", .SelectedValue = 0}
            cmbItem.Add(itm)
            For i As Integer = 1 To iItemCnt
                itm = New YmdComboItems() With
                    {
                        .DisplayMember = i.ToString,
                        .SelectedValue = i,
                        .ExVal1 = itmNengo.ConvValue + i
                     }
                cmbItem.Add(itm)
            Next

            xcmbYear.ItemsSource = cmbItem

            Return True

        Catch ex As Exception
            ' Failures are swallowed and reported only through the False result.
            Return False
        End Try


    End Function


    Private Function SetMonthList() As Boolean
        Try
            Dim cmbItem As New List(Of YmdComboItems)

            Dim itm As New YmdComboItems() With {.DisplayMember = "--", .SelectedValue = 0}
            cmbItem.Add(itm)

            For i As Integer = 1 To 12
                itm = New YmdComboItems()
                itm.DisplayMember = i.ToString
                itm.SelectedValue = i
                cmbItem.Add(itm)
            Next
            xcmbMonth.ItemsSource = cmbItem
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Item for the year and month combos. SelectedValue is the 1-based number shown, 0 for "--",
    ''' and ExVal1 holds the computed full year on year items only.
    ''' </summary>
    Public Class YmdComboItems
        Public Property DisplayMember As String
        Public Property SelectedValue As Integer
        Public Property ExVal1 As Integer
    End Class

End Class
