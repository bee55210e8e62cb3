Imports System.Data
Imports AForge
Imports AForge.Math


''' <summary>
''' Holds one row per date, with one Double column per header. The date column has no type, so it
''' stores text.
''' </summary>
Public Class TimeframeRegressionDataSet
    'This class stores data so that regression analysis can be performed. 

    'Stick the data into a datatable.

    'Use the DateMin/DateMax as reference points to get the dwollahs for the period.
    ReadOnly Property Dates As List(Of Date)
        Get
            ' CDate turns the stored date text back into a Date.
            Dim d = From row As DataRow In RawDataTable Select CDate(row(dateColumnName))
            Return d.ToList
        End Get
    End Property

    ReadOnly Property DateMin As Date
        Get
            ' Min and Max throw when there are no rows.
            Return Dates.Min
        End Get
    End Property
    ReadOnly Property DateMax As Date
        Get
            Return Dates.Max
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list on every call, without the date column, the dependent column and any
    ''' excluded columns.
    ''' </summary>
    Public Function Headers(ByVal DependentColumnName As String) As List(Of String)
        Dim l = (From columns As DataColumn In Me.RawDataTable.Columns Select columns.ColumnName).ToList
        l.Remove(Me.dateColumnName)
        l.Remove(DependentColumnName)
        For Each s In ExcludedColumns
            l.Remove(s)
        Next
        Return l
    End Function

    Dim _excludedColumns As New List(Of String)
    ReadOnly Property ExcludedColumns As List(Of String)
        Get
            Return _excludedColumns
        End Get
    End Property

    Private dateColumnName As String = "recordDate"
    Public Function ColumnValues(ByVal ColumnName As String) As List(Of Double)
        ' Returns Nothing for "Intercept", so callers must not ask for it.
        If Not ColumnName = "Intercept" Then '<-- the intercept column is added by the system, and shouldn't be calulcated
            Return (From col In Me.RawDataTable.Rows Select CDbl(col(ColumnName))).ToList

        End If
        Return Nothing
    End Function

    Public ReadOnly Property RawDataTable As DataTable
        Get
            If IsNothing(_rawDataTable) Then
                'initialize the datatable and add the dateRecord column}
                _rawDataTable = New DataTable
                _rawDataTable.Columns.Add(New DataColumn(Me.dateColumnName))

            End If
            Return _rawDataTable
        End Get
    End Property
    Private _rawDataTable As DataTable

    Public Sub AddValue(ByVal Header As String, ByVal recordDate As Date, ByVal value As Double, Optional ByVal isDependent As Boolean = False)
        Dim row As DataRow
        'add a column to the datatable if it doesn't already exist

        If Not RawDataTable.Columns.Contains(Header) Then
            Dim c As New DataColumn(Header, GetType(Double))
            ' Rows that existed before a column was added read 0 for it, and so does any date with
            ' no value for that header.
            c.DefaultValue = 0
            c.AllowDBNull = False

            RawDataTable.Columns.Add(c)
        End If
        ' The row is found by matching the date's text, so lookups depend on recordDate formatting
        ' the same way each time.
        Dim rows = RawDataTable.Select(Me.dateColumnName & "= '" & recordDate.ToString & "'")
        If rows.Count = 0 Then
            ' Only dependent values create rows. A dependent value has to be added for a date
            ' before any other value for that date will be kept.
            If isDependent Then
                row = RawDataTable.NewRow()
                row(dateColumnName) = recordDate
                RawDataTable.Rows.Add(row)
            End If

        Else
            row = rows.First
        End If

        ' With no row for the date, the value is silently dropped.
        If row.IsSomething Then
            row.Item(Header) = value
        End If
    End Sub
    ''' <summary>
    ''' Pearson correlation of two whole columns. Both columns must exist, and neither may be
    ''' "Intercept".
    ''' </summary>
    Public Function Correlation(ByVal Column1 As String, ByVal Column2 As String) As Double
        Dim pcorr As New AForge.Math.Metrics.PearsonCorrelation
        Return pcorr.GetSimilarityScore(ColumnValues(Column1).ToArray, ColumnValues(Column2).ToArray)
    End Function

End Class
