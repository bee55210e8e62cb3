Public Class CSVToOutcome
    Public Sub New(csvData As String, OutcomeName As String)
        ' Each line is expected as "date,value"; empty lines are skipped.
        Dim s = csvData.Split(vbLf)
        Dim db As New ExperimenterEntities(My.Application.ConnectionString)
        Dim Outcome As Outcome
        Dim checkOutcome = From tbl In db.Outcomes Where tbl.OutcomeName = OutcomeName

        ' A new Outcome is created only when no outcome with this name exists.
        If checkOutcome.Count = 0 Then
            Outcome = New Outcome With {.OutcomeName = OutcomeName}
            db.Outcomes.Add(Outcome)
        Else
            Outcome = checkOutcome.First
        End If
        Try
            For Each item In s
                If item <> "" Then
                    Dim t = item.Split(",")
                    Dim theDate = CDate(t(0))
                    Dim theValue = CDbl(t(1))
                    ' A date already stored for this outcome is skipped, so importing the same
                    ' file twice adds nothing.
                    Dim dataCheck = From tbl In Outcome.Outcome_Data Where tbl.OutcomeDate = theDate
                    If dataCheck.Count = 0 Then
                        Dim tmp As New Outcome_Data With {.OutcomeDate = theDate, .OutcomeValue = theValue}
                        Outcome.Outcome_Data.Add(tmp)
                        db.Outcome_Data.Add(tmp)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("There was an error connecting to the server. Check your details and try again.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

        ' Runs even after a parse error, so rows read before the bad line are still saved.
        db.SaveChanges()
        db.Dispose()
    End Sub
End Class
