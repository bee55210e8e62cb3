''' <summary>
''' XAML view whose data context is the application's shared regression log, set once its components
''' are initialized.
''' </summary>
Public Class DebugRegressions


    Public Sub New()
        InitializeComponent()
        Me.DataContext = My.Application.RegressionLog
    End Sub

End Class
