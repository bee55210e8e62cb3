' Rebuilds the results grid from a new ExperimenterDatatableGenerator stored app-wide, with one
' bound column per DataTable column.
Imports System.Windows
Imports System.Windows.Data

Public Class ucExperimentMatrix
    Public Sub New()
        InitializeComponent()
        refresh()
    End Sub
    Public Sub refresh()
        ' The app-wide instance is replaced on each refresh.
        My.Application.CurrentMasterRegression = New ExperimenterDatatableGenerator

        With My.Application.CurrentMasterRegression
            Me.rgvResult.ItemsSource = .RegressionOutput

            ' Clearing first stops repeated refreshes from adding duplicate columns.
            rgvResult.Columns.Clear()
            For Each col As DataColumn In .RegressionOutput.Columns

                Dim c As New Telerik.Windows.Controls.GridViewDataColumn
                ' Every column except Experiment is right-aligned.
                If col.ColumnName <> "Experiment" Then
                    c.TextAlignment = TextAlignment.Right
                End If
                c.DataMemberBinding = New Binding() With {.Path = New PropertyPath(col.ColumnName)}
                rgvResult.Columns.Add(c)

            Next

        End With


    End Sub
End Class
