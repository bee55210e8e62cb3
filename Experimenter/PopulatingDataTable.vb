''' <summary>
''' DataTable filled cell by cell. AddValue creates the key column, any missing Double column and
''' the keyed row as needed, and LookupValue reads a cell back by row name and column name.
''' </summary>
Public Class PopulatingDataTable
    Inherits DataTable
    Public Property PrimaryKeyColumn As String

    Public Sub AddValue(ByVal Header As String, primaryKeyValue As String, value As Double, Optional insertIndex As Integer = -1)
        ' Make key column if necessary
        If Not Me.Columns.Contains(Me.PrimaryKeyColumn) Then
            Me.Columns.Add(PrimaryKeyColumn)
        End If

        ' Make other header column if necessary
        If Not Me.Columns.Contains(Header) Then
            ' New value columns are Double, default to 0 and reject DBNull, so a cell never set
            ' reads as 0 rather than empty.
            Dim c As New DataColumn(Header, GetType(Double))
            c.DefaultValue = 0
            c.AllowDBNull = False
            Me.Columns.Add(c)
        End If

        ' Set value
        ' First find the row from the column
        Dim foundRows = Me.Select(PrimaryKeyColumn & "= '" & primaryKeyValue.Replace("'", "''") & "'")

        ' if no primary key row yet, make one
        Dim thisRow As DataRow
        If foundRows.Count = 0 Then
            thisRow = Me.NewRow
            thisRow(PrimaryKeyColumn) = primaryKeyValue

            ' The default of -1 appends the new row, and any other index places it at that
            ' position.
            If insertIndex = -1 Then
                Me.Rows.Add(thisRow)
            Else
                Me.Rows.InsertAt(thisRow, insertIndex)
            End If
        Else
            thisRow = foundRows.First
        End If

        ' Assign value
        thisRow(Header) = value
    End Sub

    Public Function LookupValue(rowName As String, columnName As String)
        Dim value = Nothing
        For Each row As DataRow In Me.Rows
            ' Matches on the first column, which is the key column only if it was added before any
            ' value column. Returns Nothing when no row matches.
            If row.Item(0) = rowName Then
                value = row.Item(Me.Columns(columnName))
                Return value
            End If
        Next
        Return value
    End Function
End Class
