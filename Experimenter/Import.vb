Imports System.Data.Entity

''' <summary>
''' Imports an outcome's daily figures from a spreadsheet: each row's first column is the date and
''' the second the figure. A date the outcome already holds is skipped, as in CSVToOutcome. The
''' window asks for the file when it opens, saves the context and closes.
''' </summary>
Public Class Import
    Inherits Window

    Private ReadOnly outcomeName As String
    Private ReadOnly ctx As ExperimenterEntities
    Private ReadOnly transform As Func(Of Outcome_Data, Outcome_Data)

    Public Sub New(outcomeName As String, ctx As ExperimenterEntities, transform As Func(Of Outcome_Data, Outcome_Data))
        Me.outcomeName = outcomeName
        Me.ctx = ctx
        Me.transform = transform
        Title = "Import " & outcomeName
        SizeToContent = SizeToContent.WidthAndHeight
    End Sub

    Private Sub Import_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Nothing means the file dialog was cancelled.
        Dim table = New ExcelLoader().LoadFile()
        If table IsNot Nothing Then
            ctx.Outcomes.Load()
            Dim outcome = ctx.Outcomes.Local.First(Function(o) o.OutcomeName = outcomeName)
            For Each row As DataRow In table.Rows
                If Not IsDBNull(row(0)) Then
                    Dim theDate = CDate(row(0))
                    If Not (From od In outcome.Outcome_Data Where od.OutcomeDate = theDate).Any Then
                        Dim tmp = transform(New Outcome_Data With {.OutcomeDate = theDate, .OutcomeValue = CDbl(row(1))})
                        outcome.Outcome_Data.Add(tmp)
                        ctx.Outcome_Data.Add(tmp)
                    End If
                End If
            Next
            ctx.SaveChanges()
        End If
        Close()
    End Sub
End Class
