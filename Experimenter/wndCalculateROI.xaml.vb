' Estimates the return on a set of proposed events for a chosen outcome. The constructor fills the
' outcome and event pickers from the database and binds the list view to the shared initiative
' collection. The add and remove buttons change that collection, and the outcome picker's
' selection triggers a recalculation; each of these then writes PredictedResult to the result
' label. PredictedResult builds a per-weekday prediction twice, once with no events and once with
' every listed initiative's event, then divides the gain by the summed initiative costs.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls

Public Class wndCalculateROI
    ''' <summary>
    ''' Shared state: bound to the list view, and read by PredictedResult both for the events to
    ''' simulate and for their total cost.
    ''' </summary>
    Dim lstInitatives As New ObservableCollection(Of ROIInitiative)
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim dm As New ExperimenterEntities(My.Application.ConnectionString)

        ' Both lists are sorted by name and materialized with ToList before being handed to the
        ' combo boxes.
        Dim lst As List(Of Outcome) = dm.Outcomes.OrderBy(Function(tbl) tbl.OutcomeName).ToList
        cmbMetrics.ItemsSource = lst

        Dim lstE As List(Of [Event]) = dm.Events.OrderBy(Function(tbl) tbl.EventName).ToList
        cmbInitative.ItemsSource = lstE

        lvInitatives.ItemsSource = lstInitatives

    End Sub

    Public ReadOnly Property PredictedResult As String
        Get


            ' Nothing while no outcome is chosen, for example when an initiative is added first;
            ' the property then returns an empty string.
            Dim currentOutcome As Outcome = CType(cmbMetrics.SelectedItem, Outcome)
            If currentOutcome Is Nothing Then
                Return ""
            End If
            'get the current days of the week sales trends and regressions
            Dim dpCurrent As New DayPrediction
            Dim dpWithEvents As New DayPrediction
            'update the current day results

            If currentOutcome.IsSomething Then
                ' Enum names are used as strings so they can be matched against coefficient names
                ' below and turned back into a day with GetDayOfWeek.
                For Each day As String In GetType(DayOfWeek).GetEnumNames()
                    ' An empty event list gives the baseline model for this weekday.
                    Dim evnt As New List(Of [Event])
                    Dim currentDayConfig As New ExperimenterDatatableGenerator(currentOutcome, evnt, day.GetDayOfWeek)
                    Dim total As Double = 0
                    ' The day's prediction is the sum of the first regression's coefficients,
                    ' taking every non-weekday term plus only the weekday term named after this
                    ' day.
                    For Each coeff In currentDayConfig.Regressions.First.Coefficients
                        ' And binds tighter than Or, so this reads (weekday term And it is this
                        ' day) Or not a weekday term; on Monday an intercept and the Monday term
                        ' count, but a Friday term does not.
                        If coeff.Name.IsDayOfWeek And coeff.Name = day Or coeff.Name.IsDayOfWeek = False Then
                            total += coeff.Value
                        End If
                    Next
                    ' Rounded to whole units before storing, so both predictions hold whole
                    ' numbers.
                    total = Math.Round(total, 0)
                    Select Case day
                        Case "Sunday"
                            dpCurrent.Sunday = total
                        Case "Monday"
                            dpCurrent.Monday = total
                        Case "Tuesday"
                            dpCurrent.Tuesday = total
                        Case "Wednesday"
                            dpCurrent.Wednesday = total
                        Case "Thursday"
                            dpCurrent.Thursday = total
                        Case "Friday"
                            dpCurrent.Friday = total
                        Case "Saturday"
                            dpCurrent.Saturday = total
                    End Select
                Next
                'now update the predicted values
                For Each day As String In GetType(DayOfWeek).GetEnumNames()
                    ' Same calculation as the baseline loop, except every listed initiative's
                    ' event is fed to the generator, so the two predictions differ only by those
                    ' events.
                    Dim evnt As New List(Of [Event])
                    'add all of the proposed events
                    For Each itm In lstInitatives
                        evnt.Add(itm.Evnt)
                    Next
                    'get a table with these events added to the table
                    Dim currentDayConfig As New ExperimenterDatatableGenerator(currentOutcome, evnt, day.GetDayOfWeek)
                    Dim total As Double = 0

                    For Each coeff In currentDayConfig.Regressions.First.Coefficients
                        If coeff.Name.IsDayOfWeek And coeff.Name = day Or coeff.Name.IsDayOfWeek = False Then
                            total += coeff.Value
                        End If
                    Next
                    total = Math.Round(total, 0)
                    Select Case day
                        Case "Sunday"
                            dpWithEvents.Sunday = total
                        Case "Monday"
                            dpWithEvents.Monday = total
                        Case "Tuesday"
                            dpWithEvents.Tuesday = total
                        Case "Wednesday"
                            dpWithEvents.Wednesday = total
                        Case "Thursday"
                            dpWithEvents.Thursday = total
                        Case "Friday"
                            dpWithEvents.Friday = total
                        Case "Saturday"
                            dpWithEvents.Saturday = total
                    End Select
                Next
            End If

            'now determine how much more revenue was created.
            Dim result As Double = dpWithEvents.YearlyTotal - dpCurrent.YearlyTotal
            'now find the cost of the changes
            Dim cost As Double = 0
            ' The gain is the with-events YearlyTotal minus the baseline YearlyTotal; the cost is
            ' the sum of all initiative values.
            For Each itm In lstInitatives
                cost += itm.Value
            Next
            Dim roi As Double
            ' With zero cost the raw gain is used as the ratio instead of dividing; a gain of 500
            ' with cost 250 gives 2, while a gain of 500 with cost 0 gives 500.
            If cost <> 0 Then
                roi = result / cost
            Else
                roi = result
            End If
            Dim roitxt As String
            ' The first matching case wins. A value above 1 is a gain per dollar. A value in (0,
            ' 1] is turned into cost per unit, so 0.25 gives "spend $4". Anything at or below 0
            ' falls to the third case.
            Select Case roi
                Case Is > 1
                    roitxt = "or an additonal " & Math.Round(roi, 2) & " " & currentOutcome.OutcomeName & " for every dollar spent."
                Case Is > 0
                    roitxt = "or spend $" & Math.Round(1 / roi, 2) & " to gain one " & currentOutcome.OutcomeName
                Case Is < 1
                    ' A negative ratio is shown as a positive loss, so -0.4 becomes "0.4 less".
                    roitxt = "or " & Math.Round(roi, 2) * -1 & " less " & currentOutcome.OutcomeName & " for every dollar spent."
                Case Else
                    roitxt = ""
            End Select

            ' The percent format multiplies by 100, so a ratio of 2 shows as about 200 %, followed
            ' by the explanation on the next line.
            Return roi.ToString("p") & vbCrLf & roitxt
        End Get
    End Property
    Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
        Dim newROI As New ROIInitiative
        newROI.Evnt = CType(cmbInitative.SelectedItem, [Event])
        ' Val reads the leading number and yields 0 for text that does not start with one, so such
        ' an initiative adds no cost.
        newROI.Value = Val(txtCost.Text)
        lstInitatives.Add(newROI)
        ' The result is recalculated after each change so the label matches the list.
        txtCost.Text = ""
        lblResult.Text = PredictedResult
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
        ' With nothing selected the collection is left unchanged, but the label is still
        ' refreshed.
        lstInitatives.Remove(CType(lvInitatives.SelectedItem, ROIInitiative))
        lblResult.Text = PredictedResult
    End Sub

    ''' <summary>
    ''' Recomputes the estimate for the newly chosen outcome.
    ''' </summary>
    Private Sub cmbMetrics_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbMetrics.SelectionChanged
        lblResult.Text = PredictedResult
    End Sub
End Class

''' <summary>
''' Pairs a proposed event with its cost; PredictedResult sums Value as the total cost.
''' </summary>
Public Class ROIInitiative
    Public Property Evnt As [Event]
    Public Property Value As Double
End Class
