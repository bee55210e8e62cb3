' A view model for one Prediction entity that works through a shared ExperimenterEntities context.
' It splits the events into those still available and those already linked to the prediction.
' AddActive and RemoveActive create or delete Prediction_Events links in the context and move each
' event between the two lists. They then raise notifications so bound views re-read the active
' list and the prediction. PredictedResult fits one ExperimenterDatatableGenerator per weekday and
' sums its coefficients into a DayPrediction. SaveChanges persists all of this through the same
' context.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class ucPredictionViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Both are fixed by the constructor, and every property reads and writes through them.
    ''' </summary>
    Dim _entity As Prediction
    Dim ctx As ExperimenterEntities
    Public ReadOnly Property entity As Prediction
        Get
            Return _entity
        End Get
    End Property
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Sub New(ByVal entity As Prediction, ByVal ctx As ExperimenterEntities)
        _entity = entity
        Me.ctx = ctx
    End Sub

    Public Property PredictionName As String
        Get
            Return entity.PredictionName
        End Get
        Set(value As String)
            entity.PredictionName = value
            NotifyPropertyChanged("PredictionName")
        End Set
    End Property

    Public ReadOnly Property OutcomeList As ObservableCollection(Of Outcome)
        Get
            ' Rebuilt from the context on each read, ordered by outcome name.
            Return ctx.Outcomes.OrderBy(Function(tbl) tbl.OutcomeName).ToObservableCollection
        End Get
    End Property

    Dim _experimentList As ObservableCollection(Of [Event])
    Public ReadOnly Property ExperimentList As ObservableCollection(Of [Event])
        Get
            ' The first read loads all events sorted by name and keeps that collection for later
            ' reads.
            If _experimentList.IsNothingO Then
                _experimentList = ctx.Events.OrderBy(Function(tbl) tbl.EventName).ToObservableCollection
            End If
            ' Every read removes events whose EventID matches an active link. An event that was
            ' already removed has no match, so repeated reads leave the list unchanged.
            For Each tbl In ActiveExperimentList
                Dim items = _experimentList.Where(Function(tbla) tbla.EventID = tbl.EventID)
                If items.Count > 0 Then
                    _experimentList.Remove(items.First)
                End If
            Next
            Return _experimentList
        End Get
    End Property
    Public ReadOnly Property ActiveExperimentList As ObservableCollection(Of Prediction_Events)
        Get
            ' Read fresh from the entity's links on each access, so views see changes only after
            ' the ActiveExperimentList notification.
            Return entity.Prediction_Events.ToObservableCollection
        End Get
    End Property

    ''' <summary>
    ''' For Each over Nothing throws, so the view must set SelectedExperiments first. Each selected
    ''' event gets a new link that points at this prediction and is added to the context.
    ''' </summary>
    Public Sub AddActive()
        For Each tbl In SelectedExperiments
            Dim pred As New Prediction_Events
            pred.Event = tbl
            pred.Prediction = entity
            ctx.Prediction_Events.Add(pred)

            ExperimentList.Remove(tbl)
        Next
        NotifyPropertyChanged("ActiveExperimentList")
        NotifyPropertyChanged("PredictedResult")
    End Sub

    Public Sub RemoveActive()
        ' This is the reverse of AddActive: the event goes back into the available list, and the
        ' link is dropped from both the context set and the entity's own collection.
        For Each tbl In SelectedActiveExperiments
            ExperimentList.Add(tbl.Event)
            ctx.Prediction_Events.Remove(tbl)
            entity.Prediction_Events.Remove(tbl)
        Next
        NotifyPropertyChanged("ActiveExperimentList")
        NotifyPropertyChanged("PredictedResult")
    End Sub

    Dim _currentRegression As New ExperimenterDatatableGenerator
    ''' <summary>
    ''' Recomputed on every read, so each PredictedResult notification triggers seven regressions.
    ''' With no outcome selected, it returns one DayPrediction whose days are all zero.
    ''' </summary>
    Public ReadOnly Property PredictedResult As List(Of DayPrediction)
        Get
            'predict the result for each weekday
            Warnings = ""
            Dim vals As New DayPrediction
            If Not SelectedOutcome.IsNothingO Then
                For Each weekday As String In GetType(DayOfWeek).GetEnumNames
                    'Get the events to use
                    Dim evs As New List(Of [Event])
                    For Each ev In entity.Prediction_Events
                        evs.Add(ev.Event)
                    Next
                    ' A separate generator is built for each weekday from the outcome, the
                    ' prediction's events and that day.
                    Dim r As New ExperimenterDatatableGenerator(SelectedOutcome, evs, weekday.GetDayOfWeek)
                    Dim predictedValue As Double = 0.0
                    'extract the value predicted for that day
                    Warnings += "R2=" & r.Regressions.First.RSquareAdjusted & vbCrLf
                    For Each c In r.Regressions.First.Coefficients
                        ' The day's own coefficient and every coefficient that is not a weekday
                        ' are summed, as if each event variable were one. Other days are skipped.
                        ' For example, intercept 10, event 3, Monday 2 and Tuesday -1 give Monday
                        ' 15.
                        If (c.Name.IsDayOfWeek And c.Name = weekday) Or (Not c.Name.IsDayOfWeek) Then
                            predictedValue = predictedValue + c.Value
                        End If
                    Next
                    ' Math.Round defaults to rounding halves to even, so 12.5 becomes 12 and 13.5
                    ' becomes 14.
                    predictedValue = Math.Round(predictedValue, 0)
                    'combine the values
                    Select Case weekday
                        Case "Sunday" : vals.Sunday = predictedValue
                        Case "Monday" : vals.Monday = predictedValue
                        Case "Tuesday" : vals.Tuesday = predictedValue
                        Case "Wednesday" : vals.Wednesday = predictedValue
                        Case "Thursday" : vals.Thursday = predictedValue
                        Case "Friday" : vals.Friday = predictedValue
                        Case "Saturday" : vals.Saturday = predictedValue
                    End Select
                Next


            End If
            ' Always a list with exactly one row.
            Dim pr As New List(Of DayPrediction)
            pr.Add(vals)
            Return pr
        End Get
    End Property
    Dim _warnings As String
    Public Property Warnings As String
        Get
            Return _warnings

        End Get
        Set(value As String)
            ' Because the PredictedResult getter assigns Warnings, every recomputation also raises
            ' a Warnings notification.
            _warnings = value
            NotifyPropertyChanged("Warnings")
        End Set
    End Property

    Public Property SelectedOutcome As Outcome
        Get
            Return entity.Outcome
        End Get
        Set(value As Outcome)
            ' Changing the outcome also notifies PredictedResult, which makes bound views
            ' recompute it.
            entity.Outcome = value
            NotifyPropertyChanged("SelectedOutcome")
            NotifyPropertyChanged("PredictedResult")
        End Set
    End Property
    Public Sub SaveChanges()
        ' This also persists the links that AddActive and RemoveActive added to or removed from
        ' the context.
        ctx.SaveChanges()
    End Sub

    Public ReadOnly Property DayOfWeekList As List(Of DayOfWeekItem)
        Get
            Dim l As New List(Of DayOfWeekItem)
            ' Rebuilt on each read, with one item per DayOfWeek name paired with the value
            ' GetDayOfWeek returns for it.
            For Each s In GetType(DayOfWeek).GetEnumNames
                Dim d As New DayOfWeekItem
                d.Name = s
                d.DayOfWeek = s.GetDayOfWeek
                l.Add(d)
            Next
            Return l
        End Get
    End Property


    ''' <summary>
    ''' The view sets this to its current selection, and AddActive reads it.
    ''' </summary>
    Dim _selectedExperiments As IEnumerable(Of [Event])
    Property SelectedExperiments As List(Of [Event])
        Get
            Return _selectedExperiments
        End Get
        Set(value As List(Of [Event]))
            _selectedExperiments = value
        End Set
    End Property
    ''' <summary>
    ''' The view sets this to its current selection, and RemoveActive reads it.
    ''' </summary>
    Dim _selectedActiveExperiments As IEnumerable(Of Prediction_Events)
    Property SelectedActiveExperiments As List(Of Prediction_Events)
        Get
            Return _selectedActiveExperiments
        End Get
        Set(value As List(Of Prediction_Events))
            _selectedActiveExperiments = value
        End Set
    End Property
End Class

Public Class DayOfWeekItem
    Property Name As String
    Property DayOfWeek As DayOfWeek
End Class
Public Class DayPrediction
    Property Sunday As Double
    Property Monday As Double
    Property Tuesday As Double
    Property Wednesday As Double
    Property Thursday As Double
    Property Friday As Double
    Property Saturday As Double

    ''' <summary>
    ''' The week's seven figures over a year of 52 weeks.
    ''' </summary>
    ReadOnly Property YearlyTotal As Double
        Get
            ' For example, 10 on each day gives 70 × 52 = 3640.
            Return (Sunday + Monday + Tuesday + Wednesday + Thursday + Friday + Saturday) * 52
        End Get
    End Property
End Class

Public Class CategoricalDataPoint
    Property xValue As String
    Property yValue As Double
End Class
