''' <summary>
''' One dated value of an outcome, stored as text and linked by OutcomeID.
''' </summary>
Public Class Outcome_Data
    Public Property Outcome_DataID As Long
    Public Property OutcomeDate As Nullable(Of Date)
    Public Property OutcomeValue As String
    Public Property OutcomeID As Long

    Public Overridable Property Outcome As Outcome

End Class
