' Reads the first worksheet of an .xlsx workbook into a DataTable through the ACE OLE DB provider,
' from a given path or from one picked in an open-file dialog. The sheet name comes from a
' separate connection that lists the workbook's tables from the provider schema. A select-all
' query on the first listed name then fills the table, with the sheet's first row used as the
' column names.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.IO

Public Class ExcelLoader

    Private Function connString(ByVal path As String)
        ' HDR=YES makes the first sheet row supply column names instead of data.
        Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & path & ";Extended Properties=""Excel 12.0 Xml;HDR=YES"";"
    End Function

    Public Function LoadFile() As Data.DataTable
        Dim diag As New OpenFileDialog With {.Filter = "Excel Files|*.xlsx"}
        ' ShowDialog returns a nullable Boolean, so a cancelled or closed dialog falls through to
        ' Nothing.
        If diag.ShowDialog = True Then
            Return LoadFile(diag.FileName)
        End If
        Return Nothing
    End Function

    Public Function LoadFile(path As String) As Data.DataTable
        Dim oledbConn As New OleDbConnection(connString(path))
        Dim dt As New DataTable
        ' Index 0 takes the first table the schema lists; a workbook with no listed tables makes
        ' this lookup throw.
        Dim oleda = New OleDbDataAdapter("select * from [" & GetExcelSheetNames(path)(0) & "]", oledbConn)
        ' Fill opens the closed connection itself and closes it again afterwards.
        oleda.Fill(dt)
        oleda.Dispose()
        oledbConn.Dispose()
        Return dt
    End Function

    ''' <summary>
    ''' Returns Nothing if the schema table is missing; an exception reaches the caller. The
    ''' connection and schema table are released in every case.
    ''' </summary>
    Private Function GetExcelSheetNames(ByVal excelFile As String) As String()
        Dim objConn As OleDbConnection = Nothing
        Dim dt As System.Data.DataTable = Nothing

        Try
            objConn = New System.Data.OleDb.OleDbConnection(connString(excelFile))
            objConn.Open()
            ' With no restrictions, the Tables schema returns every table the provider reports for
            ' the workbook, in the provider's order.
            dt = objConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

            If dt Is Nothing Then
                Return Nothing
            End If

            ' The array is sized to the row count, so each schema row fills one slot in order.
            Dim excelSheets As String() = New String(dt.Rows.Count - 1) {}
            Dim i As Integer = 0
            For Each row As DataRow In dt.Rows
                excelSheets(i) = row("TABLE_NAME").ToString()
                i += 1
            Next


            Return excelSheets
        Catch ex As Exception
            Throw
        Finally
            If objConn IsNot Nothing Then
                objConn.Close()
                objConn.Dispose()
            End If
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
        End Try
    End Function

End Class
