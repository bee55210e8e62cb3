' The window lists the events, outcomes and predictions of the loaded data file in a grouped list,
' and opens them as tabs in a Telerik document host. When the application raises NewFileLoaded,
' the title is updated and the list is rebuilt from a new entity context. After the first load,
' the list is also rebuilt whenever the selected tab changes. A double-click or a New menu command
' builds the matching editor control with its entity and context, then passes it to LoadTabItem,
' which selects any open tab with the same header instead of adding another.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Data
Imports Telerik.Windows.Controls

Class MainWindow
    ''' <summary>
    ''' Records whether the tab-selection handler is attached, so later file loads do not attach a
    ''' second one.
    ''' </summary>
    Dim listFollowsTabs As Boolean = False

    Public Sub OutcomeButtons()
        ' The list is rebuilt with a fresh context on every tab switch, as well as on each file
        ' load. The tab handler is added on the first load only.
        If Not listFollowsTabs Then AddHandler DocumentHost.SelectionChanged, Sub() Populatelbv()
        listFollowsTabs = True
        Populatelbv()
    End Sub

    ''' <summary>
    ''' Every DataObject built here shares the one new context, so an editor opened from the list
    ''' tracks its changes in that context. Each call discards the previous context and list.
    ''' </summary>
    Private Sub Populatelbv()
        Dim dataObjectList As New List(Of DataObject)

        ' The context reads from the database named by the application's current connection
        ' string, so it follows whichever file is loaded.
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)

        For Each evt In ctx.Events
            Dim dataobj As New DataObject(evt.EventName, evt, DataObject.CategoryName.Experiments, ctx)
            dataObjectList.Add(dataobj)
        Next

        For Each otc In ctx.Outcomes
            Dim dataobj As New DataObject(otc.OutcomeName, otc, DataObject.CategoryName.Outcomes, ctx)
            dataObjectList.Add(dataobj)
        Next

        lbvExperiments.ItemsSource = dataObjectList

        For Each pdn In ctx.Predictions
            Dim dataobj As New DataObject(pdn.PredictionName, pdn, DataObject.CategoryName.Predictions, ctx)
            dataObjectList.Add(dataobj)
        Next


        ' Grouping on Category gives the list one header per category.
        Dim groupDescription = New PropertyGroupDescription("Category")
        ' For a List, the default view is a ListCollectionView, so this cast to CollectionView
        ' succeeds.
        Dim dataView = TryCast(CollectionViewSource.GetDefaultView(lbvExperiments.ItemsSource), CollectionView)
        dataView.GroupDescriptions.Add(groupDescription)
        lbvExperiments.ItemsSource = dataView
    End Sub
   
    ''' <summary>
    ''' Within this window, the NewFileLoaded handler is the only caller of OutcomeButtons, so the
    ''' list stays empty until a file is loaded.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DataContext = My.Application
        AddHandler My.Application.NewFileLoaded, Sub()
                                                     Title = Path.GetFileName(My.Application.CurrentFilename) & " - TorbeVio Experimenter"
                                                     OutcomeButtons()
                                                 End Sub

        ' The Getting Started pane is added directly rather than through LoadTabItem, because it
        ' has no DataObject.
        Dim newtabItem As New RadDocumentPane With {.CanUserClose = True, .Header = "Getting Started", .Content = New gettingStarted}
        DocumentHost.Items.Add(newtabItem)
        DocumentHost.SelectedItem = newtabItem
    End Sub

    ''' <summary>
    ''' The editor gets the same context the entity was loaded from, so the editor's changes are
    ''' tracked by that context.
    ''' </summary>
    Private Sub lbvExperiments_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lbvExperiments.MouseDoubleClick
        Dim selected As DataObject = lbvExperiments.SelectedItem
        If selected Is Nothing Then Exit Sub

        Dim newtabItem As New RadDocumentPane

        Select Case selected.Category

            Case DataObject.CategoryName.Experiments
                newtabItem.Content = New AddEvent(selected.Entity, selected.ctx)

            Case DataObject.CategoryName.Outcomes
                Dim otc As Outcome = selected.Entity
                ' Copying into a separate ObservableCollection gives OutputData a collection it
                ' can observe. Adding to that copy does not add to otc.Outcome_Data.
                Dim collOD As New ObservableCollection(Of Outcome_Data)
                For Each itm In otc.Outcome_Data
                    collOD.Add(itm)
                Next
                Dim ucOutput As New OutputData(collOD, selected.ctx, otc)
                newtabItem.Content = ucOutput

            Case DataObject.CategoryName.Predictions
                Dim ucP As New ucPrediction(selected.Entity, selected.ctx)
                newtabItem.Content = ucP
        End Select

        LoadTabItem(selected, newtabItem)
    End Sub

    ''' <summary>
    ''' Tabs are matched only by header text. For example, choosing New Prediction twice gives two
    ''' items named "New Prediction": the second call selects the first tab, and the new pane and
    ''' its context are dropped.
    ''' </summary>
    Public Sub LoadTabItem(si As DataObject, newtabItem As RadDocumentPane)
        newtabItem.Header = si.ObjectName

        ' Casting each item to RadDocumentPane works because the code in this window adds only
        ' panes to the host.
        For Each tab As RadDocumentPane In DocumentHost.Items
            If tab.Header = newtabItem.Header Then
                DocumentHost.SelectedItem = tab
                Exit Sub
            End If
        Next

        DocumentHost.Items.Add(newtabItem)
        DocumentHost.SelectedItem = newtabItem
    End Sub

    ''' <summary>
    ''' The prediction is only added to the new context's set and is not written to the database
    ''' here. It is not added to the list.
    ''' </summary>
    Private Sub miNewPrediction_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miNewPrediction.Click
        Dim prd As New Prediction With {.PredictionName = "New Prediction"}
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)
        Dim ucP As New ucPrediction(prd, ctx)
        ctx.Predictions.Add(prd)

        Dim dataset As New DataObject(prd.PredictionName, prd, DataObject.CategoryName.Predictions, ctx)

        Dim newTabItem As New RadDocumentPane With {.Content = ucP}

        LoadTabItem(dataset, newTabItem)
    End Sub

    Private Sub miNewExperiment_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miNewExperiment.Click
        ' Uses the same pattern as a new prediction: a fresh context, the entity added to its set,
        ' then the editor opened through LoadTabItem.
        Dim evt As New [Event] With {.EventName = "New Event"}
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)
        ctx.Events.Add(evt)
        Dim addEvt As New AddEvent(evt, ctx)

        Dim dataset As New DataObject(evt.EventName, evt, DataObject.CategoryName.Experiments, ctx)

        Dim newTabItem As New RadDocumentPane With {.Content = addEvt}

        LoadTabItem(dataset, newTabItem)
    End Sub

    Private Sub miNewOutcome_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miNewOutcome.Click
        Dim otc As New Outcome With {.OutcomeName = "New Outcome"}
        Dim ctx As New ExperimenterEntities(My.Application.ConnectionString)
        ctx.Outcomes.Add(otc)
        ' A new outcome starts with an empty data collection.
        Dim ucOutput As New OutputData(New ObservableCollection(Of Outcome_Data), ctx, otc)

        Dim dataset As New DataObject(otc.OutcomeName, otc, DataObject.CategoryName.Outcomes, ctx)

        Dim newTabItem As New RadDocumentPane With {.Content = ucOutput}

        LoadTabItem(dataset, newTabItem)
    End Sub

    Private Sub miEffectsSummary_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miEffectsSummary.Click
        AddDocument(New ucEffectsSummary, "Effects Summary")
    End Sub

    ''' <summary>
    ''' Unlike LoadTabItem, this neither checks headers nor selects the pane. For example, clicking
    ''' Effects Summary twice adds two tabs, and the current tab stays in front.
    ''' </summary>
    Public Sub AddDocument(uc As UIElement, header As String)
        Dim newtabItem As RadDocumentPane
        newtabItem = New RadDocumentPane With {.Content = uc}

        newtabItem.Header = header

        DocumentHost.Items.Add(newtabItem)
    End Sub

    Private Sub miEffectsMatrix_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miEffectsMatrix.Click
        AddDocument(New ucExperimentMatrix, "Experiment Matrix")
    End Sub

    Private Sub rbiExit_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles rbiExit.Click
        End
    End Sub

    Private Sub rbiNew_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles rbiNew.Click
        My.Application.NewFile()
    End Sub

    Private Sub rbiOpen_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles rbiOpen.Click
        My.Application.OpenFile()
    End Sub

    ''' <summary>
    ''' The selection can become Nothing, so a file is opened only for a real selection. The
    ''' backstage is closed before opening.
    ''' </summary>
    Private Sub RecentDocumentList_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles RecentDocumentList.SelectionChanged
        If Not IsNothing(RecentDocumentList.SelectedItem) Then
            RadRibbon.IsBackstageOpen = False
            My.Application.OpenFile(CType(RecentDocumentList.SelectedItem, RecentDocument).Path)
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog blocks this window until the serial dialog closes.
    ''' </summary>
    Private Sub miEnterSerial_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miEnterSerial.Click
        Dim f As New wndSerial
        f.ShowDialog()
    End Sub

    Private Sub miImportPeopleCounter_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miImportPeopleCounter.Click
        AddDocument(New ucSyncFootfallData, "Import People Counter")
    End Sub

    Private Sub miBuyNow_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles miBuyNow.Click
        System.Diagnostics.Process.Start("http://www.torbevio.example")
    End Sub
End Class
