' Edits the Outcome_Data rows of one outcome in a grid bound to a collection the caller supplies,
' while a shared ExperimenterEntities context tracks the changes. Rows added in the grid get the
' outcome's ID and go into the context, and rows removed from the collection are removed from the
' context. Nothing reaches the database until Save calls SaveChanges. Import refills the
' collection from the context after its dialog closes. Delete uses its own context to remove the
' outcome together with its data.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows.Controls
Imports Xceed.Wpf.Toolkit

Public Class OutputData
    ''' <summary>
    ''' The context comes from the caller, and edits made here stay pending in it until SaveChanges
    ''' is called.
    ''' </summary>
    Dim ctx As ExperimenterEntities
    Dim currentOutcome As Outcome
    Dim dta As ObservableCollection(Of Outcome_Data)

    ''' <summary>
    ''' The handler builds the new row itself, so the row carries the current outcome's ID and the
    ''' context tracks it as an addition from the start.
    ''' </summary>
    Private Sub dgData_AddingNewItem(sender As Object, e As AddingNewItemEventArgs) Handles dgData.AddingNewItem
        Dim o As New Outcome_Data
        o.OutcomeID = currentOutcome.OutcomeID
        e.NewItem = o
        ctx.Outcome_Data.Add(e.NewItem)
    End Sub

    Sub New(dta As ObservableCollection(Of Outcome_Data), ctx As ExperimenterEntities, outcomeEntity As Outcome)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ctx = ctx
        Me.currentOutcome = outcomeEntity
        Me.dta = dta

        Me.dgData.ItemsSource = dta
        Me.DataContext = outcomeEntity

        ' Only Remove actions reach the context. Clear raises a Reset action instead, so clearing
        ' dta during import leaves the tracked rows alone.
        AddHandler dta.CollectionChanged, Sub(snd, args)
                                             If args.Action = NotifyCollectionChangedAction.Remove Then
                                                 For Each item In args.OldItems
                                                     ctx.Outcome_Data.Remove(item)
                                                 Next
                                             End If
                                         End Sub
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdSave.Click
        ctx.SaveChanges()
        Me.CloseTab
    End Sub

    ''' <summary>
    ''' Cancel closes the tab without saving, and it does not undo edits already tracked in ctx.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdCancel.Click
        Me.CloseTab
    End Sub

    Private Sub cmdImport_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdImport.Click
        ' The import runs on a task, so the busy flag, the import window and the reload go through
        ' the Dispatcher to the UI thread.
        Dim Task As New Threading.Tasks.Task(Sub()
                                                 Me.Dispatcher.Invoke(Sub() Me.busyindicator.IsBusy = True)
                                                 Me.Dispatcher.Invoke(Sub()
                                                                          ' ShowDialog is modal, so the reload queued next
                                                                          ' runs only after the import window closes.
                                                                          Dim imp As New Import(currentOutcome.OutcomeName, ctx, Function(tbl As Outcome_Data) tbl)
                                                                          imp.ShowDialog()
                                                                      End Sub)

                                                 Me.Dispatcher.Invoke(Sub()
                                                                          dta.Clear()

                                                                          ' The grid is refilled with this outcome's rows as
                                                                          ' the context now returns them, including any rows
                                                                          ' the import added.
                                                                          For Each item In (From tbl In ctx.Outcome_Data Where tbl.OutcomeID = currentOutcome.OutcomeID)
                                                                              dta.Add(item)
                                                                          Next

                                                                          busyindicator.IsBusy = False
                                                                      End Sub)
                                             End Sub)
        Task.Start()

    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdDelete.Click
        ' The delete uses a separate context built from the connection string, so pending edits in
        ' ctx are neither saved nor discarded by it.
        Dim db As New ExperimenterEntities(My.Application.ConnectionString)

        For Each item In (From tbl In db.Outcome_Data Where tbl.OutcomeID = currentOutcome.OutcomeID)
            db.Outcome_Data.Remove(item)
        Next

        ' The data rows are saved as deleted first, and the outcome itself is removed in a second
        ' save.
        db.SaveChanges()

        For Each item In (From tbl In db.Outcomes Where tbl.OutcomeID = currentOutcome.OutcomeID)
            db.Outcomes.Remove(item)
        Next

        db.SaveChanges()
        db.Dispose()

        Me.CloseTab
    End Sub
End Class
