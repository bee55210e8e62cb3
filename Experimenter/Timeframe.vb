''' <summary>
''' Entity holding an identifier, a name and its related outcomes.
''' </summary>
Public Class Timeframe
    Public Property TimeframeID As Long
    Public Property TimeframeName As String


    Public Overridable Property Outcomes As ICollection(Of Outcome) = New HashSet(Of Outcome)
End Class
