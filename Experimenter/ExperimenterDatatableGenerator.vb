''' <summary>
''' Builds regression inputs from the experiment database and turns the fitted coefficients into a
''' table of experiment effects per outcome. Each outcome's daily figures and each experiment's
''' occurrence days go into a TimeframeRegressionDataSet. Weekday indicator columns are then added
''' against a reference day, and the set goes either to a StepwiseRegression or to one computed
''' Accord multiple linear regression. RegressionOutput reads only StepwiseRegressions, which only
''' the parameterless constructor fills, and it filters the results by HiddenColumns,
''' isOnlySignificant and isShowingBaseline.
''' </summary>
Public Class ExperimenterDatatableGenerator

    Public Property StepwiseRegressions As List(Of StepwiseRegression)
    Public Property Regressions As List(Of Accord.Statistics.Analysis.MultipleLinearRegressionAnalysis)


    Public Property InputData As TimeframeRegressionDataSet

    ''' <summary>
    ''' One stepwise regression per outcome of the open file that has figures, on every experiment
    ''' and the weekdays. The weekday columns are controls, so they are hidden from the output.
    ''' </summary>
    Public Sub New()
        ' A new context is made for each call, and the events are loaded once and reused for every
        ' outcome.
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)
        Dim events = ctx.Events.ToList
        StepwiseRegressions = New List(Of StepwiseRegression)
        For Each otc In ctx.Outcomes.ToList
            ' Outcomes with no dated numeric row are skipped and get no regression.
            If otc.Outcome_Data.Any(AddressOf IsFigure) Then
                Dim dataSet = CreateDataSet(otc, events)
                ' No day is passed, so Wednesday is the reference day and gets no column.
                InjectDayOfWeek(dataSet)
                StepwiseRegressions.Add(New StepwiseRegression(dataSet, otc.OutcomeName))
            End If
        Next
        ' Hidden columns are filled only here; the other constructor hides nothing.
        HideStandard()
    End Sub

    ''' <summary>
    ''' One computed regression of the outcome on the given events and the weekdays but the
    ''' reference one, read from the entity objects alone.
    ''' </summary>
    Public Sub New(outcome As Outcome, events As List(Of [Event]), day As DayOfWeek)
        InputData = CreateDataSet(outcome, events)
        InjectDayOfWeek(InputData, day)
        ' The column names the set lists under the outcome name serve as the independent
        ' variables, and Compute fits them before the analysis is stored.
        Dim analysis As New Accord.Statistics.Analysis.MultipleLinearRegressionAnalysis(InputData.RawDataTable, InputData.Headers(outcome.OutcomeName).ToArray, outcome.OutcomeName, True)
        analysis.Compute()
        Regressions = New List(Of Accord.Statistics.Analysis.MultipleLinearRegressionAnalysis) From {analysis}
    End Sub

    ''' <summary>
    ''' A row that counts as a daily figure: it has a date and its value is a number.
    ''' </summary>
    Private Shared Function IsFigure(od As Outcome_Data) As Boolean
        Return od.OutcomeDate.HasValue AndAlso IsNumeric(od.OutcomeValue)
    End Function

    ''' <summary>
    ''' The outcome's daily figures as the dependent column and one column per experiment holding
    ''' its occurrences' value (1 when none is set) on each date they cover: the start date alone
    ''' for a one-day occurrence, up to the last figure's date for a perpetual one.
    ''' </summary>
    Private Function CreateDataSet(outcome As Outcome, events As IEnumerable(Of [Event])) As TimeframeRegressionDataSet
        Dim dataSet As New TimeframeRegressionDataSet
        For Each od In outcome.Outcome_Data.Where(AddressOf IsFigure)
            ' Dates are cut to midnight so that figures and occurrences line up by day.
            dataSet.AddValue(outcome.OutcomeName, od.OutcomeDate.Value.Date, CDbl(od.OutcomeValue), True)
        Next
        For Each evt In events
            For Each instance In evt.Event_Instances.Where(Function(i) i.InstanceStartDate.HasValue)
                Dim startDate = instance.InstanceStartDate.Value.Date
                ' With no end date, the span is the start day alone.
                Dim endDate = If(instance.InstanceEndDate, startDate).Date
                ' A Nothing flag counts as false, and the one-day flag wins when both flags are
                ' set.
                If instance.isOneDay Then
                    endDate = startDate
                ElseIf instance.isPerpetual Then
                    ' DateMax reflects the figures added above, which is why outcomes are loaded
                    ' before events; a perpetual occurrence starting three days before the last
                    ' figure fills four days, and one starting after it fills none.
                    endDate = dataSet.DateMax
                End If
                Dim dte = startDate
                Do While dte <= endDate
                    ' An unset value counts as 1, so an occurrence with EventValue 5 over two days
                    ' writes 5 on both days.
                    dataSet.AddValue(evt.EventName, dte, If(instance.EventValue, 1), False)
                    dte = dte.AddDays(1)
                Loop
            Next
        Next
        Return dataSet
    End Function

    ''' <summary>
    ''' Passing Wednesday moves the reference to Thursday; any other value, including the default
    ''' -1, keeps Wednesday. Every other weekday present in the set gets a 1 on its dates, so the
    ''' reference day is the baseline the weekday columns are measured against.
    ''' </summary>
    Private Sub InjectDayOfWeek(DataSet As TimeframeRegressionDataSet, Optional day As DayOfWeek = -1)
        Dim referenceDay As System.DayOfWeek
        If day = DayOfWeek.Wednesday Then
            referenceDay = DayOfWeek.Thursday
        Else
            referenceDay = DayOfWeek.Wednesday
        End If

        For Each dte In DataSet.Dates
            If dte.DayOfWeek <> referenceDay Then
                DataSet.AddValue(dte.DayOfWeek.Name, dte, 1, False)
            End If
        Next

    End Sub

    Public ReadOnly Property RegressionOutput As PopulatingDataTable
        Get
            ' Rows are keyed by the Experiment column.
            Dim res As New PopulatingDataTable With {.PrimaryKeyColumn = "Experiment"}

            For Each reg In StepwiseRegressions
                For Each xStr In reg.RawDataSet.Headers(reg.DependentVariable)
                    ' Every visible regressor first gets a 0 entry for this outcome before any
                    ' coefficient is added.
                    If Not HiddenColumns.Contains(xStr) Then res.AddValue(reg.DependentVariable, xStr, 0, -1)
                Next

                For Each analysis In reg.Regressions
                    For Each cf In analysis.Coefficients
                        ' Coefficients without a t-test result are skipped.
                        If cf.TTest.IsSomething Then
                            ' And binds tighter than Or, so this reads as (only-significant And
                            ' significant) Or not only-significant; with the filter off, every
                            ' tested coefficient passes.
                            If isOnlySignificant And cf.TTest.Significant Or Not isOnlySignificant Then
                                If cf.TTest.Significant Then
                                    ' The p-value is rounded to three places, so 0.04567 is shown
                                    ' as 0.046.
                                    My.Application.BroadcastMessage("Significant Coefficient Found: " & cf.Name & " (p=" & Math.Round(cf.TTest.PValue, 3) & ", R2=" & analysis.RSquared & ")")
                                Else
                                    My.Application.BroadcastMessage("Non-Significant Coefficient Found: " & cf.Name & " (p=" & Math.Round(cf.TTest.PValue, 3) & ", R2=" & analysis.RSquared & ")")

                                End If
                                ' The hidden check comes after the messages, so hidden weekday
                                ' coefficients are still broadcast.
                                If Not HiddenColumns.Contains(cf.Name) Then
                                    Select Case cf.Name
                                        Case "Intercept"
                                            ' The intercept appears as a Baseline row, rounded to
                                            ' one decimal, only when isShowingBaseline is set.
                                            If isShowingBaseline Then
                                                My.Application.BroadcastMessage("Adding " & cf.Name & " R2=" & analysis.RSquared)
                                                res.AddValue(reg.DependentVariable, "Baseline", Math.Round(cf.Value, 1), 0)
                                            End If
                                        Case Else
                                            ' Math.Round rounds halves to even, so 12.6 becomes 13
                                            ' but 2.5 becomes 2.
                                            res.AddValue(reg.DependentVariable, cf.Name, Math.Round(cf.Value, 0), -1)
                                    End Select
                                End If
                            End If
                        End If
                    Next
                Next


            Next

            Return res
        End Get
    End Property

    ''' <summary>
    ''' This is the same list that HiddenColumns returns, so callers can add names to it directly.
    ''' </summary>
    Private _hiddencolumns As New List(Of String)
    Public ReadOnly Property HiddenColumns As List(Of String)
        Get
            Return _hiddencolumns
        End Get
    End Property

    ''' <summary>
    ''' Each call appends the seven names again; repeated calls leave duplicates, which the Contains
    ''' checks ignore.
    ''' </summary>
    Public Sub HideStandard()
        _hiddencolumns.Add("Saturday")
        _hiddencolumns.Add("Sunday")
        _hiddencolumns.Add("Monday")
        _hiddencolumns.Add("Tuesday")
        _hiddencolumns.Add("Wednesday")
        _hiddencolumns.Add("Thursday")
        _hiddencolumns.Add("Friday")
    End Sub

    ''' <summary>
    ''' Both flags default to False and are read only when RegressionOutput is evaluated, so they
    ''' can be set after construction.
    ''' </summary>
    Public Property isOnlySignificant As Boolean
    Public Property isShowingBaseline As Boolean

End Class
