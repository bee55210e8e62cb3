' Edits one Prediction through a ucPredictionViewModel by moving events between an available list
' and an included list. Include and Remove copy the current selection of the matching list view
' into the view model and then call its add or remove operation. Either can be started by a button
' or by a double-click. Save goes through the view model, while Delete removes the prediction from
' the shared context and saves at once.
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucPrediction
    Dim vm As ucPredictionViewModel
    Dim ctx As ExperimenterEntities
    Dim entity As Prediction

    Sub New(entity As Prediction, ctx As ExperimenterEntities)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.vm = New ucPredictionViewModel(entity, ctx)
        Me.DataContext = vm
        Me.ctx = ctx
        Me.entity = entity
    End Sub

    Private Sub cmdInclude_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdInclude.Click
        Include()
    End Sub

    ''' <summary>
    ''' The selected events are copied into a new list before the view model receives them. With
    ''' nothing selected, an empty list is passed.
    ''' </summary>
    Private Sub Include()
        Dim items As New List(Of [Event])

        For Each item As [Event] In lvItems.SelectedItems
            items.Add(item)
        Next

        vm.SelectedExperiments = items
        vm.AddActive()
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdRemove.Click
        Remove()
    End Sub

    ''' <summary>
    ''' Works the same way as Include, but for the included list, whose items are Prediction_Events
    ''' rather than events.
    ''' </summary>
    Private Sub Remove()
        Dim items As New List(Of Prediction_Events)

        For Each item As Prediction_Events In lvIncluded.SelectedItems
            items.Add(item)
        Next

        vm.SelectedActiveExperiments = items
        vm.RemoveActive()
    End Sub

    Private Sub cmdSav_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdSav.Click
        vm.SaveChanges()
        Me.CloseTab()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdCancel.Click
        Me.CloseTab()
    End Sub

    Private Sub lvIncluded_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lvIncluded.MouseDoubleClick
        Remove()
    End Sub

    Private Sub lvItems_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lvItems.MouseDoubleClick
        Include()
    End Sub

    ''' <summary>
    ''' The prediction is deleted straight through the context rather than the view model, and the
    ''' change is committed immediately.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdDelete.Click
        Me.ctx.Predictions.Remove(Me.entity)
        Me.ctx.SaveChanges()

        Me.CloseTab()
    End Sub
End Class
