Imports Accord.Math
Imports Accord.Statistics
Imports Accord.Statistics.Models.Regression
Imports Accord.Statistics.Analysis
Imports System.Data
Imports System.Windows
Imports Accord.Statistics.Testing


''' <summary>
''' The constructor does all the work: it drops constant columns, then highly correlated ones, then
''' runs a regression on every remaining column pair.
''' </summary>
Public Class StepwiseRegression

    Property Regressions As New List(Of Accord.Statistics.Analysis.MultipleLinearRegressionAnalysis)

    ReadOnly Property BestRegression As Accord.Statistics.Analysis.MultipleLinearRegressionAnalysis
        Get
            ' Picks the highest unadjusted R squared. First throws if Regressions is empty.
            Return (From tbl In Regressions Order By tbl.RSquared Descending).First
        End Get
    End Property

    Public RawDataSet As TimeframeRegressionDataSet
    Property DependentVariable As String

    ''' <summary>
    ''' Exclusion changes the shared data set, so every later Headers call leaves the column out.
    ''' </summary>
    Public Sub ExcludeColumn(ColumnName As String)
        Me.RawDataSet.ExcludedColumns.Add(ColumnName)
    End Sub

    Sub New(ByVal DataSet As TimeframeRegressionDataSet, DependentVariable As String)
        'first set the data source for the regression analysis. All columns and values need to be in order.
        'ie: observation one should be the set of values
        Me.RawDataSet = DataSet
        Me.DependentVariable = DependentVariable


        ' The order matters here. Constant columns are removed before correlation is measured, and
        ' the pairs below use only the headers left after both filters.
        FilterUniform()
        FilterColinearity()
        PerformStepwiseFiltering()

    End Sub

    ''' <summary>
    ''' Builds index pairs into Headers with the first index lower than the second. With 3 columns
    ''' this gives {0,1}, {0,2} and {1,2}. With 0 or 1 columns it gives nothing.
    ''' </summary>
    Function UniquePairs() As List(Of Int32())
        'returns a list of unique pairs of integers.
        My.Application.BroadcastMessage("Loading all possible combinations for testing.")
        Dim cols As Integer = Me.RawDataSet.Headers(DependentVariable).Count

        Dim ret As New List(Of Int32())
        For i = 0 To cols
            For o = 0 To cols
                If (i + 1 + o) < cols Then
                    ret.Add({i, i + 1 + o})
                End If

            Next
        Next

        My.Application.BroadcastMessage(ret.Count & " Combinations found.")
        Return ret

    End Function

    Sub FilterUniform()
        'remove any columns which are uniformly distributed. Do not perform any regression on them.
        Dim maxValue, minValue As Double

        ' Headers returns a new list, so excluding a column inside this loop does not disturb the
        ' enumeration.
        For Each col As String In RawDataSet.Headers(DependentVariable)
            ' Min and Max throw when the table has no rows.
            minValue = RawDataSet.ColumnValues(col).Min
            maxValue = RawDataSet.ColumnValues(col).Max
            If minValue = maxValue Then
                My.Application.BroadcastMessage(col & " is not included because it has not changed. Experiment with this event to discover its contribution.")
                ExcludeColumn(col)
            End If
        Next
    End Sub

    Sub FilterColinearity()
        'next remove any colinear results.  start by determining which one column is closest to the desired result.
        'for the moment, we will remove the one which is least similar to the chance of success.
        Dim finished As Boolean = False
        ' Repeats until a whole pass excludes nothing.
        Do While finished = False
            Dim excluded, foundExclusion As Boolean
            excluded = False
            foundExclusion = False

            For Each pair As Int32() In UniquePairs()
                Dim header1, header2 As String
                header1 = RawDataSet.Headers(DependentVariable).Item(pair(0))
                header2 = RawDataSet.Headers(DependentVariable).Item(pair(1))
                Dim corr As Double = RawDataSet.Correlation(header1, header2)
                ' Only positive correlation above 0.95 counts. Strongly negative pairs are kept.
                If corr > 0.95 And Not (header1 = header2) Then
                    'the header closest to the maximum should be the one kept
                    excluded = True
                    Dim excludeHeader As String
                    If (header1 = "0") Then
                        excludeHeader = header2
                    Else
                        excludeHeader = header1
                    End If
                    My.Application.BroadcastMessage(header1 & " and " & header2 & " have exactly the same data. " & excludeHeader & " has been excluded.")
                    ExcludeColumn(excludeHeader)
                    foundExclusion = True
                    ' The pairs were taken before the exclusion, so the pass starts again.
                    Exit For
                End If

            Next
            'If I exclude something from the list, continue checking to refine it.
            'if I don't exclude anything then we know the set is fully colinear filtered.
            If Not excluded Then
                finished = True
            End If
        Loop

    End Sub

    Dim signficantColumns As New List(Of String)

    Private Sub PerformStepwiseFiltering()
        'Run regressions on each column combination which does not include the win column. handle the colinearity test.
        Dim description As String

        Dim maxCombinations As Integer = 3
        Dim iterations As Integer = 0

        'Determine if this iteration of the test is finished. If there are any relationships of interest, create a regression analysis from them.
        '  ie: Add new columns for selecting. 

        Dim selectColumns As List(Of String)
        ' Pair indices from UniquePairs refer to positions in this list, taken after filtering.
        selectColumns = RawDataSet.Headers(DependentVariable)
        For Each s In selectColumns

            description = description & s & ", "
        Next

        My.Application.BroadcastMessage("Testing columns: " & description)
        For Each Combination As Int32() In UniquePairs()
            Dim columns As New List(Of String)
            For Each i In Combination

                columns.Add(selectColumns(i))
            Next
            Dim mlra As New MultipleLinearRegressionAnalysis(RawDataSet.RawDataTable, columns.ToArray, DependentVariable, True)
            Regressions.Add(mlra)
            My.Application.RegressionLog.Add(mlra)
            iterations += 1
        Next

        'Now test each result.
        For Each result In Regressions
            result.Compute()
            For Each coefficient In result.Coefficients
                ' The intercept is skipped, and each significant name is recorded once across all
                ' pair regressions.
                If coefficient.TTest.Significant And (Not (coefficient.Name = "Intercept")) And (Not signficantColumns.Contains(coefficient.Name)) Then
                    My.Application.BroadcastMessage("Significant column found: " & coefficient.Name & " and has been flagged for additional testing.")
                    signficantColumns.Add(coefficient.Name)
                End If
            Next
        Next

        ' The combined regression is built and computed only when at least two distinct columns
        ' were significant.
        If signficantColumns.Count > 1 Then
            'Create one more regression object from the significant columns.
            My.Application.BroadcastMessage("Performing tests on remaining significant columns.")
            Regressions.Add(New MultipleLinearRegressionAnalysis(RawDataSet.RawDataTable, signficantColumns.ToArray, DependentVariable, True))
            Regressions.Last.Compute()
        End If
    End Sub

End Class
