' Routes the getting-started screen's three buttons to the application's file commands: create a
' new file, prompt to open one, or open a bundled demo file.
Imports System.IO
Imports System.Reflection
Imports System.Windows

Partial Public Class gettingStarted

    Private Sub cmdNewFile_Click(sender As Object, e As RoutedEventArgs) Handles cmdNewFile.Click

        My.Application.NewFile()

    End Sub

    Private Sub cmdOpenFile_Click(sender As Object, e As RoutedEventArgs) Handles cmdOpenFile.Click

        My.Application.OpenFile()

    End Sub

    Private Sub cmdLoadDemo_Click(sender As Object, e As RoutedEventArgs) Handles cmdLoadDemo.Click

        ' The path is built from the running assembly's folder, so it resolves wherever the
        ' program is installed rather than against the current directory.
        Dim DemoFilename As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\Sample Data\Demo File.epr"

        My.Application.OpenFile(DemoFilename)

    End Sub
End Class
