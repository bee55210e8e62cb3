' Declares the contract for page templates that the reporting engine fills.
Imports System.Windows
Imports System.Windows.Controls

Public Interface IReportTemplate
    ReadOnly Property UserControl As UserControl
    Sub AddElement(ByVal Element As FrameworkElement)
End Interface
