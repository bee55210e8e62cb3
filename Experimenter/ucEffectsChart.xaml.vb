Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.ChartView

Partial Public Class ucEffectsChart

    ''' <summary>
    ''' The named parts lblTitle and radCartesianChart are null until InitializeComponent has run.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
