' Stand-in for AForge.NET (AForge.Math), which no registry here serves. It does the real work:
' Pearson correlation, handed to MathNet.Numerics. Only the member Experimenter calls is here.

Namespace AForge.Math.Metrics

    Public Class PearsonCorrelation
        ''' <summary>
        ''' Pearson correlation of two equally long vectors; 0 when either one never varies.
        ''' </summary>
        Public Function GetSimilarityScore(p As Double(), q As Double()) As Double
            Dim r = MathNet.Numerics.Statistics.Correlation.Pearson(p, q)
            Return If(Double.IsNaN(r), 0.0, r)
        End Function
    End Class

End Namespace
