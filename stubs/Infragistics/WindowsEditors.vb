' Stand-in for the Infragistics editors of the namespace Infragistics.Windows.Editors, which
' can't be had here: each editor hands its work on to a WPF ComboBox or TextBox inside it.
Imports System.Collections
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://infragistics.com/Editors", "Infragistics.Windows.Editors")>
<Assembly: XmlnsDefinition("http://schemas.infragistics.com/xaml/wpf/Editors", "Infragistics.Windows.Editors")>

Namespace Infragistics.Windows.Editors

    ''' <summary>
    ''' 値を持つエディタの基底クラス
    ''' </summary>
    Public MustInherit Class ValueEditor
        Inherits ContentControl

        Public MustOverride Property Value As Object

    End Class

    ''' <summary>
    ''' コンボエディタ(Valueは選択項目のValuePathのプロパティ値)
    ''' </summary>
    Public Class XamComboEditor
        Inherits ValueEditor

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
            DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(XamComboEditor),
                                        New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))

        Private ReadOnly m_cmbItems As New ComboBox

        ''' <summary>
        ''' 選択項目が変わるたびに(ItemsSourceの差し替えで選択が外れた時も)このエディタをsenderとして発生する
        ''' </summary>
        Public Event SelectedItemChanged As RoutedPropertyChangedEventHandler(Of Object)

        Public Sub New()
            Content = m_cmbItems
            AddHandler m_cmbItems.SelectionChanged, AddressOf ItemsSelectionChanged
        End Sub

        Public Property ItemsSource As IEnumerable
            Get
                Return CType(GetValue(ItemsSourceProperty), IEnumerable)
            End Get
            Set(ByVal value As IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property DisplayMemberPath As String
            Get
                Return m_cmbItems.DisplayMemberPath
            End Get
            Set(ByVal value As String)
                m_cmbItems.DisplayMemberPath = value
            End Set
        End Property

        Public Property ValuePath As String

        Public Property SelectedIndex As Integer
            Get
                Return m_cmbItems.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                m_cmbItems.SelectedIndex = value
            End Set
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Return m_cmbItems.SelectedItem
            End Get
        End Property

        ''' <summary>
        ''' 設定すると、ValuePathのプロパティ値が等しい項目を選択する(なければ未選択)
        ''' </summary>
        Public Overrides Property Value As Object
            Get
                Return ItemValue(m_cmbItems.SelectedItem)
            End Get
            Set(ByVal value As Object)
                m_cmbItems.SelectedItem = m_cmbItems.Items.Cast(Of Object).FirstOrDefault(Function(item) Object.Equals(ItemValue(item), value))
            End Set
        End Property

        Private Function ItemValue(ByVal p_objItem As Object) As Object
            If p_objItem Is Nothing Then Return Nothing
            Return p_objItem.GetType().GetProperty(ValuePath).GetValue(p_objItem, Nothing)
        End Function

        Private Shared Sub OnItemsSourceChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            CType(d, XamComboEditor).m_cmbItems.ItemsSource = CType(e.NewValue, IEnumerable)
        End Sub

        Private Sub ItemsSelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
            Dim objOld As Object = If(e.RemovedItems.Count > 0, e.RemovedItems(0), Nothing)
            RaiseEvent SelectedItemChanged(Me, New RoutedPropertyChangedEventArgs(Of Object)(objOld, m_cmbItems.SelectedItem))
        End Sub

    End Class

    ''' <summary>
    ''' テキストエディタ(Valueは入力された文字列)
    ''' </summary>
    Public Class XamTextEditor
        Inherits ValueEditor

        Private ReadOnly m_txtValue As New TextBox

        Public ReadOnly Property ValueConstraint As ValueConstraint

        Public Sub New()
            Content = m_txtValue
            Focusable = False
            ValueConstraint = New ValueConstraint(m_txtValue)
        End Sub

        Public Overrides Property Value As Object
            Get
                Return m_txtValue.Text
            End Get
            Set(ByVal value As Object)
                m_txtValue.Text = CStr(value)
            End Set
        End Property

        ''' <summary>
        ''' 入力欄にフォーカスを移す
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            Return m_txtValue.Focus()
        End Function

        Public Sub SelectAll()
            m_txtValue.SelectAll()
        End Sub

    End Class

    ''' <summary>
    ''' 入力制約(MaxLength 0は制限なし)
    ''' </summary>
    Public Class ValueConstraint

        Private ReadOnly m_txtValue As TextBox

        Friend Sub New(ByVal p_txtValue As TextBox)
            m_txtValue = p_txtValue
        End Sub

        Public Property MaxLength As Integer
            Get
                Return m_txtValue.MaxLength
            End Get
            Set(ByVal value As Integer)
                m_txtValue.MaxLength = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' エディタを表示する枠(Contentのエディタ)
    ''' </summary>
    Public Class ValuePresenter
        Inherits ContentControl

        Public ReadOnly Property Editor As ValueEditor
            Get
                Return TryCast(Content, ValueEditor)
            End Get
        End Property

    End Class

End Namespace
