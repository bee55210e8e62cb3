''' <summary>
''' Marks the dates of a TimeframeRegressionDataSet with a 1 under their weekday's name through
''' InjectDayOfWeek; the other methods here have empty bodies.
''' </summary>
Public Class RTest


    Public Sub LoadDBData()

    End Sub

    Public Sub LoadTestData()

    End Sub

    Public Sub Inject_Weather(ByVal DataSet As TimeframeRegressionDataSet)

    End Sub

    Public Sub Inject_EnvironementVariables(ByVal DataSet As TimeframeRegressionDataSet)

    End Sub

    ''' <summary>
    ''' The default of -1 stands for no particular day, so the Else branch handles every weekday;
    ''' any value of 0 or more marks only that one weekday.
    ''' </summary>
    Private Sub InjectDayOfWeek(ByVal DataSet As TimeframeRegressionDataSet, Optional ByVal Day As DayOfWeek = -1)
        For Each dt In DataSet.Dates
            If Day >= 0 Then
                If dt.DayOfWeek = Day Then
                    DataSet.AddValue(dt.DayOfWeek.Name, dt, 1, False)
                End If
            Else
                ' With no day given, Sunday (0) through Friday (5) are marked and Saturday (6) is
                ' not, since only values below Saturday pass.
                If dt.DayOfWeek < DayOfWeek.Saturday Then DataSet.AddValue(dt.DayOfWeek.Name, dt, 1, False)
            End If
        Next
    End Sub

    Private Sub InjectDatePairs(ByVal tdfs As TimeframeRegressionDataSet)

    End Sub
End Class
