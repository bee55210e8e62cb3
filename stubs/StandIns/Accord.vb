' Stand-in for Accord.NET (Accord.Math and Accord.Statistics), which no registry here serves.
' It does the real work: multiple linear regression by least squares with t-tests and R²,
' the numerics handed to MathNet.Numerics. Only the members Experimenter calls are here.
Imports System.Data
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.Distributions

Namespace Accord.Math

    Friend NotInheritable Class MatrixAlgebra
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Moore-Penrose pseudo-inverse through the singular value decomposition. Singular values
        ''' below max(rows, columns) * largest singular value * machine epsilon count as zero, so a
        ''' rank-deficient matrix (a repeated or constant column) still has one.
        ''' </summary>
        Public Shared Function PseudoInverse(a As Matrix(Of Double)) As Matrix(Of Double)
            Dim svd = a.Svd(True)
            Dim s = svd.S
            Dim tolerance = System.Math.Max(a.RowCount, a.ColumnCount) * s.Maximum() * 2.220446049250313E-16
            Dim inverted = Matrix(Of Double).Build.Dense(a.ColumnCount, a.RowCount)
            For i = 0 To s.Count - 1
                If s(i) > tolerance Then inverted(i, i) = 1 / s(i)
            Next
            ' A = U S V', so A+ = V S+ U'.
            Return svd.VT.TransposeThisAndMultiply(inverted).TransposeAndMultiply(svd.U)
        End Function
    End Class

End Namespace

Namespace Accord.Statistics.Models.Regression

    ''' <summary>
    ''' Ordinary least squares y = X b. The minimum-norm solution b = X+ y is used, so collinear
    ''' columns share their effect instead of making the fit fail. R² is measured about the mean
    ''' when centered (a model with an intercept), else about zero.
    ''' </summary>
    Friend Class MultipleLinearRegression
        Public ReadOnly Property Coefficients As Double()
        Public ReadOnly Property StandardErrors As Double()
        Public ReadOnly Property DegreesOfFreedom As Integer
        Public ReadOnly Property RSquared As Double

        Public Sub New(x As Matrix(Of Double), y As Vector(Of Double), centered As Boolean)
            Dim pinv = Accord.Math.MatrixAlgebra.PseudoInverse(x)
            Dim b = pinv * y
            Dim residuals = y - x * b
            Dim rss = residuals.DotProduct(residuals)
            Dim deviations = If(centered AndAlso y.Count > 0, y - y.Sum() / y.Count, y)
            Dim tss = deviations.DotProduct(deviations)
            ' An output that never varies leaves nothing to explain.
            RSquared = If(tss > 0, 1 - rss / tss, 0.0)
            DegreesOfFreedom = x.RowCount - x.ColumnCount
            ' (X'X)+ = X+ X+', whose diagonal scales the residual variance.
            Dim variance = If(DegreesOfFreedom > 0, rss / DegreesOfFreedom, 0.0)
            Dim covarianceDiagonal = pinv.TransposeAndMultiply(pinv).Diagonal()
            Coefficients = b.ToArray()
            StandardErrors = covarianceDiagonal.Select(Function(d) System.Math.Sqrt(System.Math.Max(d, 0) * variance)).ToArray()
        End Sub
    End Class

End Namespace

Namespace Accord.Statistics.Testing

    ''' <summary>
    ''' Two-sided Student's t-test that an estimate is zero, significant at the 5% level.
    ''' </summary>
    Public Class TTest
        Public ReadOnly Property Statistic As Double
        Public ReadOnly Property PValue As Double

        Public ReadOnly Property Significant As Boolean
            Get
                Return PValue < 0.05
            End Get
        End Property

        Public Sub New(estimate As Double, standardError As Double, degreesOfFreedom As Integer)
            If degreesOfFreedom <= 0 OrElse Not standardError > 0 Then
                ' No residual degrees of freedom or no spread: an exact zero is no evidence, any
                ' other estimate is exact.
                Statistic = If(estimate = 0 OrElse degreesOfFreedom <= 0, 0.0, System.Math.Sign(estimate) * Double.PositiveInfinity)
                PValue = If(Statistic = 0, 1.0, 0.0)
            Else
                Statistic = estimate / standardError
                PValue = 2 * StudentT.CDF(0, 1, degreesOfFreedom, -System.Math.Abs(Statistic))
            End If
        End Sub
    End Class

End Namespace

Namespace Accord.Statistics.Analysis

    Public Class LinearRegressionCoefficient
        ''' <summary>The input column's name, or "Intercept".</summary>
        Public Property Name As String
        Public Property Value As Double
        ''' <summary>Nothing until the analysis is computed.</summary>
        Public Property TTest As Accord.Statistics.Testing.TTest
    End Class

    ''' <summary>
    ''' Regresses the output column of a table on its input columns (all numeric), with an
    ''' intercept when asked. Coefficients are named on construction and filled in by Compute.
    ''' </summary>
    Public Class MultipleLinearRegressionAnalysis
        Private ReadOnly _table As DataTable
        Private ReadOnly _inputs As String()
        Private ReadOnly _output As String
        Private ReadOnly _intercept As Boolean

        Public ReadOnly Property Coefficients As New List(Of LinearRegressionCoefficient)
        Public ReadOnly Property RSquared As Double
        Public ReadOnly Property RSquareAdjusted As Double

        Public Sub New(table As DataTable, inputs As String(), output As String, intercept As Boolean)
            _table = table
            _inputs = inputs
            _output = output
            _intercept = intercept
            For Each name In inputs
                Coefficients.Add(New LinearRegressionCoefficient With {.Name = name})
            Next
            If intercept Then Coefficients.Add(New LinearRegressionCoefficient With {.Name = "Intercept"})
        End Sub

        Public Sub Compute()
            Dim n = _table.Rows.Count
            Dim p = Coefficients.Count
            Dim x = Matrix(Of Double).Build.Dense(n, p, 1.0)
            Dim y = Vector(Of Double).Build.Dense(n)
            For r = 0 To n - 1
                Dim row = _table.Rows(r)
                For c = 0 To _inputs.Length - 1
                    x(r, c) = Convert.ToDouble(row(_inputs(c)))
                Next
                y(r) = Convert.ToDouble(row(_output))
            Next

            Dim fit As New Accord.Statistics.Models.Regression.MultipleLinearRegression(x, y, _intercept)
            For i = 0 To p - 1
                Coefficients(i).Value = fit.Coefficients(i)
                Coefficients(i).TTest = New Accord.Statistics.Testing.TTest(fit.Coefficients(i), fit.StandardErrors(i), fit.DegreesOfFreedom)
            Next
            _RSquared = fit.RSquared
            ' p counts the intercept. With no residual degrees of freedom there is nothing to adjust by.
            _RSquareAdjusted = If(fit.DegreesOfFreedom > 0, 1 - (1 - fit.RSquared) * (n - 1) / fit.DegreesOfFreedom, fit.RSquared)
        End Sub
    End Class

End Namespace
