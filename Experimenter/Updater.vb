Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Timers
''' <summary>
''' Checks for a newer build every five minutes. When one is found, it downloads the update zip and
''' hands it to an external updater program.
''' </summary>
Public Class Updater
    ''' <summary>
    ''' Shared so that only one download runs at a time across instances. It is set before
    ''' downloading and cleared only when a download fails to start or finish.
    ''' </summary>
    Shared isUpdating As Boolean = False
    Public Sub New()
        Dim updatetimer As New Timer
        AddHandler updatetimer.Elapsed, AddressOf SearchUpdate
        ' 300000 ms is five minutes. Elapsed fires on a thread-pool thread, not the UI thread.
        updatetimer.Interval = 300000
        updatetimer.Start()

    End Sub
    ''' <summary>
    ''' Downloads the published build number and compares it numerically with the build part of this
    ''' assembly's version; for example, 120 against 118 starts an update. Errors are swallowed, so
    ''' the next tick simply tries again.
    ''' </summary>
    Private Sub SearchUpdate()
        Try
            Dim wbc As New WebClient
            Dim build = wbc.DownloadString("http://www.vendor.example/update/experimenter.txt")
            If Not isUpdating And build > Assembly.GetExecutingAssembly.GetName.Version.Build Then
                isUpdating = True
                UpdateProgram()
            End If
        Catch ex As Exception

        End Try

    End Sub
    Public Sub UpdateProgram()
        ' Runs the download on a background task so the timer thread returns at once.
        Dim updateTask As New Task(AddressOf DoUpdate)
        updateTask.Start()
    End Sub
    Private Shared Sub DoUpdate()
        Try
            ' The zip is saved in the application folder, where the updater program is told to
            ' find it by name.
            Dim path = My.Application.Path & "\experimenterupdate.zip"
            Dim wbc As New WebClient
            wbc.DownloadFileAsync(New Uri("http://www.vendor.example/update/experimenter.zip"), path)
            AddHandler wbc.DownloadFileCompleted, AddressOf RunUpdate
        Catch ex As Exception
            ' Clearing the flag lets a later tick retry after the download fails to start.
            isUpdating = False
        End Try
    End Sub
    Private Shared Sub RunUpdate(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        ' A failed or cancelled download leaves no whole zip, so the next check tries again.
        If e.Error IsNot Nothing Or e.Cancelled Then
            isUpdating = False
            Return
        End If
        ' Starts the updater program with this process id, the zip name and the executable name as
        ' arguments. isUpdating stays set, so no further download starts.
        Process.Start(My.Application.Path & "\FootfallUpdater.exe", "--p=" & My.Application.ProcessID & " --z=experimenterupdate.zip --e=""Experimenter.exe""")
    End Sub
End Class
