Imports System.Windows
Imports Telerik.Windows.Controls

Public Class ucSyncFootfallData

    ''' <summary>
    ''' Setting the DataContext to My.Settings lets XAML bindings read and write saved settings. The
    ''' password box has no bindable Password property, so the password is copied in here and copied
    ''' back out in PasswordChanged.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.DataContext = My.Settings
        txtPassword.Password = My.Settings.FootfallPassword
    End Sub


    ''' <summary>
    ''' Downloads date,value lines for the chosen location. It adds each date that is not yet stored
    ''' as a data point of that location's outcome, and creates the outcome if it does not exist. A
    ''' location must already be selected.
    ''' </summary>
    Private Sub Sync()
        ' Ask the server for data
        Dim wc As New System.Net.WebClient
        Dim res = wc.DownloadString("http://footfall.example/GetCounterData.php?username=" & Uri.EscapeDataString(txtUsername.Text) & "&password=" & Uri.EscapeDataString(txtPassword.Password) & "&location=" & Uri.EscapeDataString(CType(rcbLocations.SelectedItem, RadComboBoxItem).Content))
        ' Empty pieces are skipped below, such as the one after a final line feed.
        Dim lines = res.Split(vbLf)
        Dim DB = New ExperimenterEntities(My.Application.ConnectionString)

        ' The outcome is found by its name: the location, a line break, then "Customers Per Day".
        ' Each location therefore gets its own outcome.
        Dim locationOutcomeName As String = CType(rcbLocations.SelectedItem, RadComboBoxItem).Content & vbCrLf & "Customers Per Day"
        Dim query = From tbl In DB.Outcomes
                                   Where (tbl.OutcomeName = locationOutcomeName)

        Dim Outcome As Outcome
        If query.Count = 0 Then
            Dim newFootfallOutcome As New Outcome
            With newFootfallOutcome
                .OutcomeName = locationOutcomeName
            End With
            DB.Outcomes.Add(newFootfallOutcome)
            Outcome = newFootfallOutcome
        Else
            Outcome = query.First
        End If
        Try
            For Each line In lines
                If line <> "" Then
                    Dim vals = line.Split(",")
                    ' The two fields become a Date and a Double through implicit conversions. A
                    ' malformed line throws, goes to the catch and stops the remaining lines.
                    Dim dt As Date = vals(0)
                    Dim val As Double = vals(1)

                    ' Dates that are already stored are skipped, so a repeated sync adds only new
                    ' days. For example, if days 1 and 2 are stored and the server sends days 1 to
                    ' 3, only day 3 is added.
                    Dim query2 = From tbl In Outcome.Outcome_Data
                                                                      Where tbl.OutcomeDate = dt
                    If query2.Count = 0 Then
                        Dim newValue As New Outcome_Data
                        newValue.OutcomeDate = dt
                        newValue.OutcomeValue = val
                        Outcome.Outcome_Data.Add(newValue)
                        ' Adding the row to both the navigation collection and the DbSet attaches
                        ' it to the context, so SaveChanges inserts it linked to this outcome.
                        DB.Outcome_Data.Add(newValue)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("There was an error connecting to the server. Check your details and try again.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        ' This runs even after a caught error, so rows parsed before the failure are still saved.
        DB.SaveChanges()

    End Sub

    ''' <summary>
    ''' Sync is blocked when no location is selected, because Sync casts the selected item directly.
    ''' </summary>
    Private Sub cmdSync_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles cmdSync.Click
        If rcbLocations.SelectedItem Is Nothing Then
            MessageBox.Show("Choose a location before you sync.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Exit Sub
        End If
        Sync()
        My.Settings.Save()
        Me.CloseTab()
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles cmdSave.Click
        My.Settings.Save()
        Me.CloseTab()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles cmdCancel.Click
        Me.CloseTab()
    End Sub

    Private Sub txtPassword_PasswordChanged(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles txtPassword.PasswordChanged
        My.Settings.FootfallPassword = txtPassword.Password
    End Sub

    ''' <summary>
    ''' The location list is fetched again with the current credentials each time the drop-down
    ''' opens, and it replaces the previous items.
    ''' </summary>
    Private Sub rcbLocations_DropDownOpened(sender As System.Object, e As System.EventArgs) Handles rcbLocations.DropDownOpened
        Dim wc As New System.Net.WebClient
        Dim res = wc.DownloadString("http://footfall.example/GetCounterLocations.php?username=" & Uri.EscapeDataString(txtUsername.Text) & "&password=" & Uri.EscapeDataString(txtPassword.Password))
        Dim locs = res.Split(vbLf)

        rcbLocations.Items.Clear()

        For Each loc As String In locs
            If loc <> "" Then
                Dim item As New RadComboBoxItem
                item.Content = loc
                rcbLocations.Items.Add(item)
            End If
        Next
    End Sub
End Class
