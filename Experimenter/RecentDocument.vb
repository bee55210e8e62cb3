Imports System.IO
Imports System.Windows.Media.Imaging
''' <summary>
''' Display wrapper for one recent-file path: for C:\data\run.epr, Header is run.epr and Folder is
''' C:\data. The constructor never sets Icon, so it stays Nothing until assigned.
''' </summary>
Public Class RecentDocument
    Private _path As String
    Public ReadOnly Property Header As String
        Get
            Return IO.Path.GetFileName(_path)
        End Get
    End Property
    Public ReadOnly Property Folder As String
        Get
            Return IO.Path.GetDirectoryName(_path)
        End Get
    End Property
    Public Property Icon As BitmapImage
    Public Sub New(path As String)
        _path = path
    End Sub
    Public ReadOnly Property Path As String
        Get
            Return _path
        End Get
    End Property
End Class
