' A small working stand-in for the people-counter server footfall.example (which cannot be had here).
' It serves GetCounterLocations.php (one location a line) and GetCounterData.php (one "date,value" line a day)
' over HTTP from a folder of CSV files: one file a location, named "<location>.csv", its lines "date,value",
' passed through as they are. Only the user name and password it is started with are accepted.
' Usage: FootfallServer <data folder> <user name> <password> [port, default 80]
Imports System.IO
Imports System.Net
Imports System.Text

Module Program
    Sub Main(args As String())
        If args.Length < 3 Then
            Console.WriteLine("Usage: FootfallServer <data folder> <user name> <password> [port, default 80]")
            Return
        End If
        Dim folder = args(0), userName = args(1), password = args(2)
        Dim port = If(args.Length > 3, args(3), "80")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://+:" & port & "/")
        listener.Start()
        Console.WriteLine("Serving " & folder & " on port " & port)
        Do
            Dim context = listener.GetContext()
            Dim query = context.Request.QueryString
            Dim lines As IEnumerable(Of String)
            If query("username") <> userName OrElse query("password") <> password Then
                context.Response.StatusCode = 401
                lines = {"Wrong user name or password"}
            ElseIf context.Request.Url.AbsolutePath = "/GetCounterLocations.php" Then
                lines = Directory.GetFiles(folder, "*.csv").Select(Function(f) Path.GetFileNameWithoutExtension(f))
            ElseIf context.Request.Url.AbsolutePath = "/GetCounterData.php" AndAlso File.Exists(Path.Combine(folder, query("location") & ".csv")) Then
                lines = File.ReadAllLines(Path.Combine(folder, query("location") & ".csv"))
            Else
                context.Response.StatusCode = 404
                lines = {"Not found"}
            End If
            Dim body = Encoding.UTF8.GetBytes(String.Concat(lines.Select(Function(l) l & vbLf)))
            context.Response.ContentType = "text/plain; charset=utf-8"
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
