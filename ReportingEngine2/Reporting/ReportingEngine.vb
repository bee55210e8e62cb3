' Turns an ordered list of user controls into a paginated FixedDocument. Each element is laid out,
' then added to a fresh instance of the template's type for as long as the template's height plus
' the element's height and vertical margins stays below PageHeight. When an element does not fit,
' the filled template is put on the current page, and a new page and template begin. Template must
' be set before Report is read. DoRender forces synchronous layout so that heights can be read,
' and DoEvents pumps the dispatcher before the document is returned.
Imports System.Security.Permissions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Threading

Namespace Reporting
Public Class ReportingEngine

    ''' <summary>
    ''' These are kept in display order. Each read of Report moves them into new template instances,
    ''' so the document from an earlier read loses its content.
    ''' </summary>
    Private _reportElements As New List(Of UserControl)
    Private _Template As IReportTemplate
    Private _ElementMargin As New Thickness(10)
    ''' <summary>
    ''' Both values size every FixedPage. Only PageHeight limits fitting, while the width is given
    ''' to each template's control.
    ''' </summary>
    Private _PageWidth As Integer = 794
    Private _PageHeight As Integer = 1123

    Public ReadOnly Property ReportElements As List(Of UserControl)
        Get
            Return _reportElements
        End Get
    End Property

    Public Property Template As IReportTemplate
        Get
            Return _Template
        End Get
        Set(ByVal value As IReportTemplate)
            _Template = value
        End Set
    End Property

    Public Property ElementMargin As Thickness
        Get
            Return _ElementMargin
        End Get
        Set(ByVal value As Thickness)
            _ElementMargin = value
        End Set
    End Property

    Public Property PageWidth As Integer
        Get
            Return _PageWidth
        End Get
        Set(ByVal value As Integer)
            _PageWidth = value
        End Set
    End Property

    Public Property PageHeight As Integer
        Get
            Return _PageHeight
        End Get
        Set(ByVal value As Integer)
            _PageHeight = value
        End Set
    End Property

    ''' <summary>
    ''' A whole new document is built on every read, and there is always at least one page, even
    ''' when there are no elements.
    ''' </summary>
    Public ReadOnly Property Report As FixedDocument
        Get
            Dim doc As New FixedDocument
            Dim page As FixedPage
            Dim pageContent As PageContent
            Dim tempTemplate As IReportTemplate
            Dim renderUserControl As UserControl
            Dim templateUserControl As UserControl
            pageContent = New PageContent
            page = New FixedPage With {.Width = PageWidth, .Height = PageHeight}

            ' Lays out every element first so ActualHeight is valid when fitting. An element placed by
            ' an earlier read still sits in that read's template, so it is taken out first.
            For Each renderUserControl In ReportElements
                If TypeOf renderUserControl.Parent Is Panel Then CType(renderUserControl.Parent, Panel).Children.Remove(renderUserControl)
                DoRender(renderUserControl)
            Next

            doc.Pages.Add(pageContent)
            pageContent.Child = page

            ' Template itself is never filled. It only supplies the type that is created by full
            ' name from its assembly, which needs a public parameterless constructor.
            tempTemplate = CType(Template.GetType().Assembly.CreateInstance(Template.GetType().FullName), IReportTemplate)
            tempTemplate.UserControl.Width = page.Width

            For Each templateUserControl In ReportElements

                DoRender(templateUserControl)

                ' For example, with PageHeight 1123, a template 900 high and an element 200 high
                ' with margins 10 and 10, the sum is 1120 and the element fits. An element 210
                ' high gives 1130 and starts a new page.
                If CheckCanFit(templateUserControl, tempTemplate) Then
                    tempTemplate.AddElement(templateUserControl)
                Else

                    page.Children.Add(tempTemplate.UserControl)
                    pageContent = New PageContent()
                    page = New FixedPage With {.Width = PageWidth, .Height = PageHeight}
                    tempTemplate = CType(Template.GetType().Assembly.CreateInstance(Template.GetType().FullName), IReportTemplate)
                    tempTemplate.UserControl.Width = page.Width
                    pageContent.Child = page
                    doc.Pages.Add(pageContent)
                    ' The element that overflowed always opens the new page, so an element taller
                    ' than a page gets a page of its own and is not split.
                    tempTemplate.AddElement(templateUserControl)
                End If
            Next
            ' The last template is only attached here, because the loop attaches a template only
            ' when it overflows.
            page.Children.Add(tempTemplate.UserControl)
            DoEvents()

            Return doc
        End Get
    End Property

    Public Sub DoRender(uc As FrameworkElement)
        ' Measuring against unbounded space gives the element its natural size, and arranging at
        ' that size sets ActualHeight.
        uc.Measure(New Size(Double.MaxValue, Double.MaxValue))
        uc.Arrange(New Rect(New Point(0, 0), uc.DesiredSize))
        uc.UpdateLayout()
    End Sub

    Private Function CheckCanFit(ByVal element As FrameworkElement, page As IReportTemplate) As Boolean
        ' The template is laid out again on each check so that its ActualHeight includes the
        ' elements added so far.
        DoRender(page.UserControl)
        ' The comparison is strict, so content that exactly fills the page counts as not fitting.
        If element.ActualHeight + element.Margin.Top + element.Margin.Bottom + page.UserControl.ActualHeight < PageHeight Then
            Return True
        End If
        Return False
    End Function

    Private Function CreateType(Of T As New)() As T
        Return Activator.CreateInstance(Of T)()
    End Function

    <SecurityPermissionAttribute(SecurityAction.Demand, Flags:=SecurityPermissionFlag.UnmanagedCode)> Public Sub DoEvents()
        ' PushFrame runs a nested message loop until the Background-priority callback clears
        ' Continue, so queued work of higher priority runs first.
        Dim frame = New DispatcherFrame()
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(Function(f As Object)
                                                                                                                     CType(f, DispatcherFrame).Continue = False
                                                                                                                     Return Nothing
                                                                                                                 End Function), frame)
        Dispatcher.PushFrame(frame)
    End Sub

End Class
End Namespace
