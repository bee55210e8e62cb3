' Builds one bar chart for each regression output column and stacks the charts vertically. Refresh
' runs once at construction and again on every NewFileLoaded event. Each run replaces the
' application's shared CurrentMasterRegression with a new generator and reads its RegressionOutput
' table.
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.ChartView

Partial Public Class ucEffectsSummary

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Refresh()
        AddHandler My.Application.NewFileLoaded, AddressOf Refresh

    End Sub

    Private Sub Refresh()

        ' Clearing first keeps charts from a previous file from piling up on each reload.
        Me.stkCharts.Children.Clear()

        My.Application.CurrentMasterRegression = New ExperimenterDatatableGenerator

        With My.Application.CurrentMasterRegression

            For Each col As DataColumn In .RegressionOutput.Columns
                ' The Experiment column only labels rows, so it gets no chart of its own.
                If col.Caption = "Experiment" Then
                    Continue For
                End If
                Dim uc As New ucEffectsChart
                uc.radCartesianChart.Series.Clear()
                uc.lblTitle.Text = col.Caption

                Dim dataPoints As New List(Of CategoricalDataPoint)
                Dim dp As CategoricalDataPoint
                For Each row As DataRow In .RegressionOutput.Rows
                    dp = New CategoricalDataPoint
                    ' Each row becomes one bar: the cell in this column sets its height, and the
                    ' first column's text is its category.
                    dp.yValue = CDbl(row.Item(col.Caption))
                    dp.xValue = CStr(row.Item(0))
                    dataPoints.Add(dp)
                Next

                Dim b As New BarSeries
                With b
                    .CategoryBinding = New PropertyNameDataPointBinding("xValue")
                    .ValueBinding = New PropertyNameDataPointBinding("yValue")
                    .ItemsSource = dataPoints
                    .ShowLabels = True
                    .ClipToPlotArea = False
                    .ClipToBounds = False
                End With

                uc.radCartesianChart.Series.Add(b)

                Me.stkCharts.Children.Add(uc)

            Next

        End With
    End Sub
End Class
