''' <summary>
''' Join row that links one prediction to one event by their IDs.
''' </summary>
Public Class Prediction_Events
    Public Property PredictionEventID As Long
    Public Property EventID As Long
    Public Property PredictionID As Long

    Public Overridable Property Prediction As Prediction
    Public Overridable Property [Event] As [Event]

End Class
