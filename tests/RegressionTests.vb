Imports Xunit

Public Class RegressionTests
    ''' <summary>
    ''' A Monday, so offset d is d mod 7 weekdays after Monday: offset 5 is a Saturday.
    ''' </summary>
    Private Shared ReadOnly FirstMonday As New Date(2026, 1, 5)

    ''' <summary>
    ''' Builds a Sales outcome with one figure, as text, for each of days consecutive days from
    ''' FirstMonday, leaving out the skip date when one is given.
    ''' </summary>
    Private Shared Function MakeOutcome(days As Integer, figure As Func(Of Date, Double), Optional skip As Date? = Nothing) As Outcome
        Dim otc As New Outcome With {.OutcomeName = "Sales"}
        For d = 0 To days - 1
            Dim dte = FirstMonday.AddDays(d)
            ' With skip Nothing, Equals on the empty nullable returns False, so every day is kept.
            If Not skip.Equals(dte) Then otc.Outcome_Data.Add(New Outcome_Data With {.OutcomeDate = dte, .OutcomeValue = figure(dte).ToString})
        Next
        Return otc
    End Function

    Private Shared Function MakeEvent(name As String, ParamArray instances As Event_Instances()) As [Event]
        Dim evt As New [Event] With {.EventName = name}
        For Each i In instances : evt.Event_Instances.Add(i) : Next
        Return evt
    End Function

    <Fact>
    Public Sub PredictionGivesBackBaselineWeekdayLiftAndExperimentLift()
        ' The promo runs from offset 9 to 20, a Wednesday to a Saturday, so it covers Saturdays
        ' and other weekdays alike.
        Dim promo = MakeEvent("Promo", New Event_Instances With {.InstanceStartDate = FirstMonday.AddDays(9), .InstanceEndDate = FirstMonday.AddDays(20)})
        Dim inPromo = Function(dte As Date) dte >= FirstMonday.AddDays(9) And dte <= FirstMonday.AddDays(20)
        ' Figures are exactly 100, plus 30 on Saturdays, plus 20 inside the promo, so a promo
        ' Saturday reads 150 and a noiseless fit must return those parts with an R squared of 1.
        Dim otc = MakeOutcome(42, Function(dte) 100 + If(dte.DayOfWeek = DayOfWeek.Saturday, 30, 0) + If(inPromo(dte), 20, 0))

        Dim gen As New ExperimenterDatatableGenerator(otc, New List(Of [Event]) From {promo}, DayOfWeek.Saturday)
        Dim coefficients = gen.Regressions.First.Coefficients.ToDictionary(Function(c) c.Name, Function(c) c.Value)

        ' Wednesday is the reference day left out of the columns, and every day but Saturday
        ' shares the same base, so the intercept is 100 and Monday's coefficient is 0.
        Assert.Equal(100, coefficients("Intercept"), 6)
        Assert.Equal(30, coefficients("Saturday"), 6)
        Assert.Equal(20, coefficients("Promo"), 6)
        Assert.Equal(0, coefficients("Monday"), 6)
        Assert.Equal(1, gen.Regressions.First.RSquared, 6)
    End Sub

    <Fact>
    Public Sub DataSetMarksOccurrencesOnlyOnDatesWithFigures()
        Dim gap = FirstMonday.AddDays(3)
        ' Figures equal the day of the month over 14 days, with offset 3 (a Thursday) left out, so
        ' 13 dated figures remain once the blank ones below are skipped.
        Dim otc = MakeOutcome(14, Function(dte) dte.Day, gap)
        ' A figure cleared in the grid ("") or never given (Nothing) is skipped like one with no date.
        otc.Outcome_Data.Add(New Outcome_Data With {.OutcomeDate = FirstMonday.AddDays(14), .OutcomeValue = ""})
        otc.Outcome_Data.Add(New Outcome_Data With {.OutcomeDate = FirstMonday.AddDays(15)})
        ' OneDay marks only its start, offset 1; Perpetual runs from offset 10 to the last dated
        ' figure, offset 13, with value 5; Undated has no start and gets no column; AcrossGap
        ' spans the gap but marks only offsets 2 and 4, which have figures.
        Dim events As New List(Of [Event]) From {
            MakeEvent("OneDay", New Event_Instances With {.InstanceStartDate = FirstMonday.AddDays(1), .InstanceEndDate = FirstMonday.AddDays(5), .isOneDay = True}),
            MakeEvent("Perpetual", New Event_Instances With {.InstanceStartDate = FirstMonday.AddDays(10), .InstanceEndDate = FirstMonday.AddDays(10), .isPerpetual = True, .EventValue = 5}),
            MakeEvent("Undated", New Event_Instances With {.InstanceEndDate = FirstMonday.AddDays(5)}),
            MakeEvent("AcrossGap", New Event_Instances With {.InstanceStartDate = gap.AddDays(-1), .InstanceEndDate = gap.AddDays(1)})}

        Dim ds = New ExperimenterDatatableGenerator(otc, events, DayOfWeek.Monday).InputData

        Assert.Equal(13, ds.Dates.Count)
        Assert.DoesNotContain(gap, ds.Dates)
        Assert.DoesNotContain(FirstMonday.AddDays(14), ds.Dates)
        Assert.DoesNotContain(FirstMonday.AddDays(15), ds.Dates)
        ' Picks the dates whose value at the same index in the column is nonzero, as each
        ' ColumnValues list lines up with Dates.
        Dim marked = Function(col As String) ds.Dates.Where(Function(d, i) ds.ColumnValues(col)(i) <> 0).ToList
        Assert.Equal({FirstMonday.AddDays(1)}, marked("OneDay"))
        Assert.Equal({10, 11, 12, 13}.Select(Function(d) FirstMonday.AddDays(d)), marked("Perpetual"))
        Assert.Equal(5, ds.ColumnValues("Perpetual").Max)
        Assert.Equal({gap.AddDays(-1), gap.AddDays(1)}, marked("AcrossGap"))
        Assert.False(ds.RawDataTable.Columns.Contains("Undated"))

        ' The reference weekday is left out: Wednesday, or Thursday when the day asked for is Wednesday.
        Assert.Equal({"OneDay", "Perpetual", "AcrossGap", "Monday", "Tuesday", "Friday", "Saturday", "Sunday", "Thursday"}, ds.Headers("Sales"))
        Dim wednesday = New ExperimenterDatatableGenerator(otc, New List(Of [Event]), DayOfWeek.Wednesday).InputData
        Assert.Contains("Wednesday", wednesday.Headers("Sales"))
        Assert.DoesNotContain("Thursday", wednesday.Headers("Sales"))

        ' Headers reflects ExcludedColumns when it is read, so adding to it afterwards still drops
        ' Perpetual; the date column is never a header.
        ds.ExcludedColumns.Add("Perpetual")
        Assert.DoesNotContain("Perpetual", ds.Headers("Sales"))
        Assert.DoesNotContain("recordDate", ds.Headers("Sales"))
    End Sub

    <Fact>
    Public Sub CorrelationOfColumns()
        Dim ds As New TimeframeRegressionDataSet
        For d = 0 To 4
            ds.AddValue("Sales", FirstMonday.AddDays(d), d, True)
            ds.AddValue("Up", FirstMonday.AddDays(d), 2 * d + 1)
            ds.AddValue("Down", FirstMonday.AddDays(d), -d)
        Next
        ' Sales runs 0 to 4, Up is 2d+1 and Down is -d, so both are exact linear relations: Up
        ' correlates 1 with Sales and -1 with Down.
        Assert.Equal(1, ds.Correlation("Sales", "Up"), 9)
        Assert.Equal(-1, ds.Correlation("Up", "Down"), 9)
    End Sub

    <Fact>
    Public Sub PopulatingDataTableKeepsOneRowPerKey()
        Dim table As New PopulatingDataTable With {.PrimaryKeyColumn = "Experiment"}
        ' Each AddValue fills one cell of the row with that key; the two Promo calls share one
        ' row.
        table.AddValue("Sales", "Promo", 20)
        table.AddValue("Footfall", "Promo", 7)
        ' The fourth argument 0 places Baseline first, ahead of the earlier Promo row.
        table.AddValue("Sales", "Baseline", 100, 0)
        table.AddValue("Sales", "Owner's day", 3)

        Assert.Equal({"Baseline", "Promo", "Owner's day"}, table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal(7.0, table.LookupValue("Promo", "Footfall"))
        Assert.Equal(0.0, table.LookupValue("Baseline", "Footfall"))
        Assert.Equal(3.0, table.LookupValue("Owner's day", "Sales"))
        Assert.Null(table.LookupValue("Missing", "Sales"))
    End Sub
End Class
