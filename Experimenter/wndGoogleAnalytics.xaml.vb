' Imports chosen statistics from a Google Analytics profile as outcomes. The constructor lists the
' profiles from the GoogleAnalytics helper, the profile picker stores the choice, and the sync
' button calls addStat once per ticked box. addStat fetches a year of daily data, turns the rows
' into date,value lines, passes them to CSVToOutcome and raises ImportedData. Listeners therefore
' get one event per imported statistic.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports Google.Apis.Analytics.v3.Data

Public Class wndGoogleAnalytics
    Dim gac As New GoogleAnalytics
    ''' <summary>
    ''' Set by the profile picker; addStat reads its Id and Name, so sync stops with a message while
    ''' it is Nothing.
    ''' </summary>
    Dim currentProfile As Profile
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cmbProfile.ItemsSource = gac.Profiles

    End Sub

    Private Sub Import()


    End Sub

    Private Sub cmbProfile_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbProfile.SelectionChanged
        currentProfile = CType(cmbProfile.SelectedItem, Profile)
    End Sub

    Event ImportedData()

    Private Sub cmdSync_Click(sender As Object, e As RoutedEventArgs) Handles cmdSync.Click
        If currentProfile Is Nothing Then
            MessageBox.Show("Choose a profile before you sync.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Exit Sub
        End If
        ' IsChecked is a nullable Boolean, so comparing it with True treats an unset box as
        ' unticked.
        If chkDirectTraffic.IsChecked = True Then
            ' Medium-split statistics request ga:date plus ga:medium, giving rows of date, medium,
            ' value; hence date index 0, value index 2, and a filter on index 1 by the medium
            ' text.
            addStat("visitors", "Direct Traffic", "ga:medium", 0, 2, 1, "(none)")
        End If

        If chkHits.IsChecked = True Then
            addStat("pageviews", "Page Views")
        End If

        If chkNewVisitors.IsChecked = True Then
            addStat("newVisits", "New Visits")
        End If

        If chkReferrals.IsChecked = True Then
            addStat("visitors", "Referrals", "ga:medium", 0, 2, 1, "referral")
        End If

        If chkSearchReferrals.IsChecked = True Then
            addStat("visitors", "Search Engine Traffic", "ga:medium", 0, 2, 1, "organic")
        End If

        If chkSiteTime.IsChecked = True Then
            addStat("timeOnSite", "Time On Site")
        End If

        If chkVisitors.IsChecked = True Then
            addStat("visitors", "Visitors")
        End If
    End Sub
    Sub addStat(ByVal metricName As String, ByVal displayName As String, Optional ByVal dimension As String = "", Optional ByVal dateindex As Double = 0, Optional ByVal valueIndex As Double = 1, Optional ByVal filterIndex As Double = -1, Optional ByVal filterString As String = "")
        ' The leading comma lets the extra dimension be appended after ga:date in the request.
        If dimension <> "" Then
            dimension = "," & dimension
        End If
        ' The range runs from 365 days ago to yesterday, dates only.
        Dim GoogledData As GaData = gac.GetData(DateAdd(DateInterval.Day, -365, Now).Date, DateAdd(DateInterval.Day, -1, Now).Date, "ga:" & metricName, "ga:date" & dimension, "ga:" & currentProfile.Id, Nothing)
        Dim CSVData As String = ""
        For Each row As IList(Of String) In GoogledData.Rows
            ' A filter index of -1 means no filtering; otherwise only rows whose column at that
            ' index equals filterString are kept.
            If filterIndex > -1 Then
                If row(filterIndex) = filterString Then
                    ' Parsed as yyyyMMdd with the invariant culture, then written out using the
                    ' current culture's date format.
                    Dim dt As Date = Date.ParseExact(row(dateindex), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None)
                    CSVData &= dt & "," & row(valueIndex) & vbCrLf
                End If
            ElseIf filterIndex = -1 Then
                Dim dt As Date = Date.ParseExact(row(dateindex), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None)
                CSVData &= dt & "," & row(valueIndex) & vbCrLf
            End If
        Next

        ' The outcome name is the profile name and the display name on two lines.
        Dim newOut As New CSVToOutcome(CSVData, currentProfile.Name & vbCrLf & displayName)

        RaiseEvent ImportedData()
    End Sub

End Class
