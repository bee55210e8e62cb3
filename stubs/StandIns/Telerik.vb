' Plain stand-in for Telerik UI for WPF (no registry here serves it), built on WPF's own controls:
' only the controls and members that Experimenter's code and XAML use. Each control shows its
' content with the WPF control it inherits; the chart lists each category with its value and
' draws no bars; the themes change nothing.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>
<Assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.ChartView")>

Namespace Telerik.Windows.Controls

    ''' <summary>
    ''' A tab control: its first tab, "File", holds the backstage; the ribbon tabs follow and the
    ''' first of them is selected at start.
    ''' </summary>
    Public Class RadRibbonView
        Inherits TabControl

        Private ReadOnly backstageTab As New TabItem With {.Header = "File"}

        Public Property Backstage As RadRibbonBackstage
            Get
                Return CType(backstageTab.Content, RadRibbonBackstage)
            End Get
            Set(value As RadRibbonBackstage)
                backstageTab.Content = value
                If Not Items.Contains(backstageTab) Then Items.Insert(0, backstageTab)
            End Set
        End Property

        Public Property IsBackstageOpen As Boolean
            Get
                Return SelectedItem Is backstageTab
            End Get
            Set(value As Boolean)
                If value Then
                    SelectedItem = backstageTab
                ElseIf SelectedItem Is backstageTab AndAlso Items.Count > 1 Then
                    SelectedIndex = 1
                End If
            End Set
        End Property

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            If Items.Contains(backstageTab) AndAlso Items.Count > 1 Then SelectedIndex = 1
        End Sub
    End Class

    Public Class RadRibbonTab
        Inherits TabItem
    End Class

    ''' <summary>The backstage: its items are tabs down the left side.</summary>
    Public Class RadRibbonBackstage
        Inherits TabControl

        Public Sub New()
            TabStripPlacement = Dock.Left
        End Sub
    End Class

    ''' <summary>
    ''' A backstage tab. A click on it raises Click; an item without content acts as a command only
    ''' and is not selected.
    ''' </summary>
    Public Class RadRibbonBackstageItem
        Inherits TabItem

        Public Event Click As RoutedEventHandler

        Protected Overrides Sub OnMouseLeftButtonDown(e As MouseButtonEventArgs)
            If Content IsNot Nothing Then MyBase.OnMouseLeftButtonDown(e)
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class RadRibbonButton
        Inherits Button
    End Class

    Public Class RadListBox
        Inherits ListBox
    End Class

    ''' <summary>A tab control whose tabs are RadDocumentPane items (each one's Parent is the group).</summary>
    Public Class RadPaneGroup
        Inherits TabControl

        ''' <summary>
        ''' Raised for the group's own tab changes only; the routed SelectionChanged also bubbles
        ''' up from every grid, list and combo box inside a tab.
        ''' </summary>
        Public Shadows Event SelectionChanged As SelectionChangedEventHandler

        Protected Overrides Sub OnSelectionChanged(e As SelectionChangedEventArgs)
            MyBase.OnSelectionChanged(e)
            RaiseEvent SelectionChanged(Me, e)
        End Sub
    End Class

    ''' <summary>
    ''' A tab. Its header shows the Header text and, while CanUserClose, a button that removes the
    ''' pane from its group.
    ''' </summary>
    Public Class RadDocumentPane
        Inherits TabItem

        Public Property CanUserClose As Boolean = True

        Public Sub New()
            Dim row As New FrameworkElementFactory(GetType(StackPanel))
            row.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)
            Dim text As New FrameworkElementFactory(GetType(TextBlock))
            text.SetBinding(TextBlock.TextProperty, New Binding())
            row.AppendChild(text)
            Dim closeButton As New FrameworkElementFactory(GetType(Button))
            closeButton.SetValue(ContentControl.ContentProperty, "x")
            closeButton.SetValue(FrameworkElement.MarginProperty, New Thickness(6, 0, 0, 0))
            closeButton.SetBinding(UIElement.VisibilityProperty, New Binding("CanUserClose") With {.Source = Me, .Converter = New BooleanToVisibilityConverter()})
            closeButton.AddHandler(ButtonBase.ClickEvent, New RoutedEventHandler(Sub(sender, e) CType(Parent, ItemsControl).Items.Remove(Me)))
            row.AppendChild(closeButton)
            HeaderTemplate = New DataTemplate With {.VisualTree = row}
        End Sub
    End Class

    ''' <summary>A DataGrid whose ItemsSource also takes a DataTable (an IListSource): it shows the table's view.</summary>
    Public Class RadGridView
        Inherits DataGrid

        Public Shadows Property ItemsSource As Object
            Get
                Return MyBase.ItemsSource
            End Get
            Set(value As Object)
                If TypeOf value Is IListSource Then value = CType(value, IListSource).GetList()
                MyBase.ItemsSource = CType(value, Collections.IEnumerable)
            End Set
        End Property
    End Class

    ''' <summary>A text column: DataMemberBinding is its binding and names its header.</summary>
    Public Class GridViewDataColumn
        Inherits DataGridTextColumn

        Private _textAlignment As TextAlignment

        Public Property TextAlignment As TextAlignment
            Get
                Return _textAlignment
            End Get
            Set(value As TextAlignment)
                _textAlignment = value
                Dim cellStyle As New Style(GetType(TextBlock))
                cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, value))
                ElementStyle = cellStyle
            End Set
        End Property

        Public Property DataMemberBinding As Global.System.Windows.Data.Binding
            Get
                Return TryCast(MyBase.Binding, Global.System.Windows.Data.Binding)
            End Get
            Set(value As Global.System.Windows.Data.Binding)
                MyBase.Binding = value
                Header = value.Path.Path
            End Set
        End Property
    End Class

    Public Class RadComboBox
        Inherits ComboBox
    End Class

    Public Class RadComboBoxItem
        Inherits ComboBoxItem
    End Class

    ''' <summary>The chart: its series are its items, shown one under the other.</summary>
    Public Class RadCartesianChart
        Inherits ItemsControl

        Public ReadOnly Property Series As ItemCollection
            Get
                Return Items
            End Get
        End Property

        Public Property HorizontalAxis As ChartView.CartesianAxis
        Public Property VerticalAxis As ChartView.CartesianAxis
    End Class

    Public NotInheritable Class StyleManager
        Public Shared Property ApplicationTheme As Theme
    End Class

    Public Class Theme
    End Class

    Public Class Windows8Theme
        Inherits Theme
    End Class

End Namespace

Namespace Telerik.Windows.Controls.ChartView

    Public MustInherit Class CartesianAxis
    End Class

    Public Class CategoricalAxis
        Inherits CartesianAxis
    End Class

    Public Class LinearAxis
        Inherits CartesianAxis
    End Class

    Public Class PropertyNameDataPointBinding
        Public Sub New(propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Public Property PropertyName As String
    End Class

    ''' <summary>
    ''' Lists each data point as one line: its category, then its value. No bars are drawn;
    ''' ShowLabels and ClipToPlotArea are kept and change nothing.
    ''' </summary>
    Public Class BarSeries
        Inherits ItemsControl

        Private _categoryBinding As PropertyNameDataPointBinding
        Private _valueBinding As PropertyNameDataPointBinding

        Public Property CategoryBinding As PropertyNameDataPointBinding
            Get
                Return _categoryBinding
            End Get
            Set(value As PropertyNameDataPointBinding)
                _categoryBinding = value
                BuildItemTemplate()
            End Set
        End Property

        Public Property ValueBinding As PropertyNameDataPointBinding
            Get
                Return _valueBinding
            End Get
            Set(value As PropertyNameDataPointBinding)
                _valueBinding = value
                BuildItemTemplate()
            End Set
        End Property

        Public Property ShowLabels As Boolean
        Public Property ClipToPlotArea As Boolean = True

        Private Sub BuildItemTemplate()
            If _categoryBinding Is Nothing OrElse _valueBinding Is Nothing Then Return
            Dim row As New FrameworkElementFactory(GetType(StackPanel))
            row.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)
            Dim category As New FrameworkElementFactory(GetType(TextBlock))
            category.SetBinding(TextBlock.TextProperty, New Binding(_categoryBinding.PropertyName))
            category.SetValue(FrameworkElement.WidthProperty, 250.0)
            row.AppendChild(category)
            Dim value As New FrameworkElementFactory(GetType(TextBlock))
            value.SetBinding(TextBlock.TextProperty, New Binding(_valueBinding.PropertyName) With {.StringFormat = "N2"})
            row.AppendChild(value)
            ItemTemplate = New DataTemplate With {.VisualTree = row}
        End Sub
    End Class

End Namespace
