' A user control that serves as a report page: elements passed through the interface are added to
' the wrpElements container. The control shows the long date of the moment it was created.
Imports ReportingEngine2

Public Class ReportTemplate
    Implements IReportTemplate

    Public Sub AddElement(Element As FrameworkElement) Implements IReportTemplate.AddElement
        wrpElements.Children.Add(Element)
    End Sub

    Public ReadOnly Property UserControl As UserControl Implements IReportTemplate.UserControl
        Get
            Return Me
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        lblDate.Text = Now.ToLongDateString
    End Sub
End Class
