' Provides a tab for editing the dated occurrences of one event. The constructor binds the grid to
' an observable copy of the event's Event_Instances and keeps the context it was given. Changes
' stay pending in that context until Save calls SaveChanges; Cancel closes the tab without saving.
' New, import and delete update both the observable list and the entity side, so the grid and the
' context stay in step. Deleting the whole event uses separate contexts and commits at once.
Imports System.Collections.ObjectModel
Imports System.Data.Entity


Partial Public Class AddEvent

    Dim ctx As ExperimenterEntities
    Dim evnt As [Event]
    Dim instances As ObservableCollection(Of Event_Instances)


    Public Sub New(ByVal evnt As [Event], ByVal ctx As ExperimenterEntities)
        InitializeComponent()

        Me.evnt = evnt
        ' The grid refreshes only through this observable copy, so each add or remove must touch
        ' both this list and the entity side.
        Me.instances = evnt.Event_Instances.ToObservableCollection

        Me.dgEvent.ItemsSource = instances
        Me.ctx = ctx
        Me.DataContext = evnt
        AddHandler cmdImportOccurance.Click, AddressOf cmdImportOccurance_Click
    End Sub


    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdNew.Click
        NewItem()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSave.Click
        ctx.SaveChanges()
        Me.CloseTab()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdCancel.Click
        Me.CloseTab()
    End Sub

    Private Sub cmdDeleteEvent_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDeleteEvent.Click
        ' This local context hides the field, so the deletion commits apart from any unsaved edits
        ' in the shared one.
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)
        Dim qEvents = From tbl In ctx.Events
                    Where tbl.EventID = evnt.EventID


        'We also have to delete any prediction events
        Dim innerctx As New ExperimenterEntities(My.Application.ConnectionString)

        For Each itm In qEvents
            Dim qRemoveEvents = From tbl In innerctx.Prediction_Events
                               Where tbl.EventID = itm.EventID

            For Each delItm In qRemoveEvents
                innerctx.Prediction_Events.Remove(delItm)
            Next
            ctx.Events.Remove(itm)
        Next
        ' Prediction events are saved before the event rows that they reference.
        innerctx.SaveChanges()
        ctx.SaveChanges()


        Me.CloseTab()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDelete.Click
        Dim instance As Event_Instances = dgEvent.SelectedItem
        ' SelectedItem is Nothing when no row is selected.
        If instance Is Nothing Then Exit Sub
        Me.instances.Remove(instance)

        ' Marks the row for deletion in the shared context; it is removed only when Save runs.
        ctx.Event_Instances.Remove(instance)

    End Sub

    Private Sub AddEvent_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If instances.Count = 0 Then
            NewItem()
        End If

        ' Items(0) always exists here, because an empty list has just been given one new item.
        Me.dgEvent.SelectedItem = dgEvent.Items(0)

    End Sub

    ''' <summary>
    ''' Each spreadsheet row is an occurrence's start and end date; the rows are saved with Save.
    ''' </summary>
    Private Sub cmdImportOccurance_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim table = New ExcelLoader().LoadFile()
        If table Is Nothing Then Exit Sub
        For Each row As DataRow In table.Rows
            ' Rows with an empty first cell are skipped; column 0 is the start date and column 1
            ' the end date.
            If Not IsDBNull(row(0)) Then
                Dim newItm As New Event_Instances With {.isPerpetual = False, .InstanceStartDate = CDate(row(0)), .InstanceEndDate = CDate(row(1))}
                evnt.Event_Instances.Add(newItm)
                instances.Add(newItm)
            End If
        Next
    End Sub

    Private Sub NewItem()
        Dim newItm As New Event_Instances
        With newItm
            .isPerpetual = False
            ' A new occurrence starts and ends today, so it covers a single day.
            .InstanceStartDate = Now.Date
            .InstanceEndDate = Now.Date
        End With
        evnt.Event_Instances.Add(newItm)
        instances.Add(newItm)

        Me.dgEvent.SelectedItem = newItm

    End Sub
End Class
