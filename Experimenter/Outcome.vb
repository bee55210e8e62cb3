''' <summary>
''' Entity for an outcome with units and a timeframe, holding its dated data points and the
''' predictions made about it.
''' </summary>
Public Class Outcome
    Public Property OutcomeID As Long
    Public Property OutcomeName As String
    Public Property Units As String
    Public Property TimeframeID As Long

    Public Overridable Property Outcome_Data As ICollection(Of Outcome_Data) = New HashSet(Of Outcome_Data)
    Public Overridable Property Timeframe As Timeframe
    Public Overridable Property Predictions As ICollection(Of Prediction) = New HashSet(Of Prediction)

End Class
