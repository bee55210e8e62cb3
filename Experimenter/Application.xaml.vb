Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Threading
Imports Accord.Statistics.Analysis
Imports Microsoft.Win32
Imports Telerik.Windows.Controls
''' <summary>
''' Application object that holds the open data file, the licensing state and the regression
''' history, and reports changes through PropertyChanged so bound views refresh.
''' </summary>
Public Class Application
    Inherits System.Windows.Application
    Implements INotifyPropertyChanged

    Public Event Message(message As String)

    ''' <summary>
    ''' Raises Message to the current subscribers. Nothing is stored, so listeners attached later
    ''' miss earlier messages.
    ''' </summary>
    Public Sub BroadcastMessage(message As String)
        RaiseEvent Message(message)
    End Sub
    ''' <summary>
    ''' Regression analyses kept for the session. The collection is created once and this class
    ''' never replaces it, so bindings to RegressionLog see added items through collection-change
    ''' notifications.
    ''' </summary>
    Private _regressionLog As New ObservableCollection(Of MultipleLinearRegressionAnalysis)
    Public ReadOnly Property RegressionLog As ObservableCollection(Of MultipleLinearRegressionAnalysis)
        Get
            Return _regressionLog
        End Get

    End Property
    Private _isRegistered As Boolean = False
    Public Property IsRegistered() As Boolean
        Get
            Return _isRegistered
        End Get
        Set(value As Boolean)
            _isRegistered = value
            ' StartupApp sets this when the key does not expire, and the notification updates any
            ' view bound to it.
            NotifyPropertyChanged("IsRegistered")
        End Set
    End Property
    Private _currentMasterRegression As ExperimenterDatatableGenerator
    Public Property CurrentMasterRegression() As ExperimenterDatatableGenerator
        Get
            Return _currentMasterRegression
        End Get
        Set(value As ExperimenterDatatableGenerator)
            _currentMasterRegression = value
            NotifyPropertyChanged("CurrentMasterRegression")
        End Set
    End Property
    ''' <summary>
    ''' A file counts as loaded once CurrentFilename is non-empty. VB string equality treats Nothing
    ''' as "", so this is False before any file has been chosen.
    ''' </summary>
    Public ReadOnly Property IsFileLoaded() As Boolean
        Get
            If CurrentFilename = "" Then
                Return False
            Else
                Return True

            End If
        End Get
    End Property

    Public Event NewFileLoaded()
    ''' <summary>
    ''' Builds an Entity Framework connection string that points at the current file through the
    ''' SQLite provider. The path is wrapped in double quotes so that spaces in it survive.
    ''' </summary>
    Public ReadOnly Property ConnectionString
        Get
            Return "metadata=res://*/ExperimenterModel.csdl|res://*/ExperimenterModel.ssdl|res://*/ExperimenterModel.msl;provider=System.Data.SQLite;provider connection string='data source=" & """" & CurrentFilename & """" & ";'"
        End Get
    End Property

    Private _currentFilename As String
    Public Property CurrentFilename As String
        Get
            Return _currentFilename
        End Get
        Set(ByVal value As String)
            _currentFilename = value
            ' NewFileLoaded fires on every assignment, even when the same path is set again, and
            ' it fires before the recent list is updated.
            RaiseEvent NewFileLoaded()
            ' Settings may hold no recent list on first use, so an empty one is created before it
            ' is read.
            If My.Settings.RecentDocuments.IsNothingO Then
                My.Settings.RecentDocuments = New System.Collections.Specialized.StringCollection
            End If
            ' Paths already in the list keep their position; only new paths go to the front.
            If Not My.Settings.RecentDocuments.Contains(value) Then
                My.Settings.RecentDocuments.Insert(0, value)
                ' Caps the list at ten. When an eleventh path is inserted at index 0, the oldest
                ' moves to index 10 and is removed.
                If My.Settings.RecentDocuments.Count > 10 Then My.Settings.RecentDocuments.RemoveAt(10)
                My.Settings.Save()
                ' RecentDocuments is rebuilt from settings on each read, so this notification
                ' makes bindings fetch the new list.
                NotifyPropertyChanged("RecentDocuments")
            End If

            NotifyPropertyChanged("IsFileLoaded")

        End Set
    End Property

    ''' <summary>
    ''' Folder that holds the running assembly. Updater uses it to place the downloaded zip and to
    ''' find the updater program.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Return Directory.GetParent(Assembly.GetExecutingAssembly().Location()).FullName
        End Get
    End Property

    ''' <summary>
    ''' Current process id, which Updater passes to the updater program on its command line.
    ''' </summary>
    Public ReadOnly Property ProcessID() As Double
        Get
            Return Process.GetCurrentProcess.Id
        End Get
    End Property

    ''' <summary>
    ''' On first run, creates a 30-day trial key and saves it. It then loads the stored key, warns
    ''' about expiring keys, and marks non-expiring keys as registered. The main window opens when
    ''' the key is valid and not expired, or when it never expires. Otherwise the serial dialog is
    ''' shown, and the main window opens only if that dialog returns True.
    ''' </summary>
    Private Sub StartupApp()
        StyleManager.ApplicationTheme = New Windows8Theme
        Dim sEngine As New SerialEngine
        Dim wndMain As New MainWindow
        If My.Settings.IsFirstRun Then
            My.Settings.SerialNumber = sEngine.GenerateTrial
            My.Settings.IsFirstRun = False
            My.Settings.Save()
        End If
        sEngine.SerialKey = My.Settings.SerialNumber
        ' Only expiring keys get the warning; for example, with 3 days left the user sees "You
        ' have 3 days remaining on your free trial."
        If sEngine.DaysRemaining <= 5 And sEngine.Expires Then MessageBox.Show("You have " & sEngine.DaysRemaining & " days remaining on your free trial.")
        If Not sEngine.Expires Then Me.IsRegistered = True
        ' VB binds And tighter than Or, so this reads as (valid And not expired) Or non-expiring.
        If sEngine.isValid() And sEngine.isExpired = False Or Not sEngine.Expires Then

            wndMain.Show()
        Else
            If sEngine.isExpired = True Then MessageBox.Show("Your 30 day trial has expired. Please enter a valid serial number or purchase one from http://www.vendor.example")
            Dim wnd As New wndSerial
            If wnd.ShowDialog = True Then wndMain.Show()
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Creates a data file by copying the blank database template beside the executable over the
    ''' chosen path, overwriting any existing file, and then makes the copy current.
    ''' </summary>
    Public Sub NewFile()
        Dim d As New SaveFileDialog
        d.DefaultExt = ".epr"
        d.Filter = "Experimenter Data File|*.epr"
        If d.ShowDialog = True Then
            File.Copy(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) & "\blankDB\bdb", d.FileName, True)
            ' Setting CurrentFilename raises NewFileLoaded and adds the path to the recent list.
            My.Application.CurrentFilename = d.FileName
        End If
    End Sub

    ''' <summary>
    ''' Prompts for an existing .epr file; cancelling the dialog leaves the current file unchanged.
    ''' </summary>
    Public Sub OpenFile()
        Dim d As New OpenFileDialog
        d.DefaultExt = ".epr"
        d.Filter = "Experimenter Data File|*.epr"
        If d.ShowDialog = True Then

            My.Application.CurrentFilename = d.FileName
        End If
    End Sub
    ''' <summary>
    ''' Makes the given path current, as when opening from the recent list, without checking that
    ''' the file exists.
    ''' </summary>
    Public Sub OpenFile(path As String)
        My.Application.CurrentFilename = path
    End Sub

    Public Sub NotifyPropertyChanged(propertyname As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyname))
    End Sub

    Private _recentDocuments As List(Of RecentDocument)
    ''' <summary>
    ''' Builds a fresh list from settings on each read, so the result is a snapshot and changes to
    ''' it are not saved.
    ''' </summary>
    Public ReadOnly Property RecentDocuments As List(Of RecentDocument)
        Get
            _recentDocuments = New List(Of RecentDocument)
            For Each str As String In My.Settings.RecentDocuments
                _recentDocuments.Add(New RecentDocument(str))
            Next
            Return _recentDocuments

        End Get

    End Property

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shows the message of any exception the dispatcher did not handle and marks it handled, so
    ''' the application keeps running instead of closing.
    ''' </summary>
    Private Sub Application_DispatcherUnhandledException(sender As Object, e As Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException
        MessageBox.Show(e.Exception.Message)
        e.Handled = True
    End Sub


End Class
