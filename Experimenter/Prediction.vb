''' <summary>
''' Entity for a named prediction about one outcome, linked to events through Prediction_Events
''' rows.
''' </summary>
Public Class Prediction
    Public Property PredictionID As Long
    Public Property PredictionName As String
    Public Property OutcomeID As Long

    Public Overridable Property Prediction_Events As ICollection(Of Prediction_Events) = New HashSet(Of Prediction_Events)
    Public Overridable Property Outcome As Outcome

End Class
