' One occurrence of an experiment: an optional start and end date, one-day and perpetual flags and
' an optional value, tied to its parent [Event] through EventID.
Imports System

Public Class Event_Instances
    Public Property Event_InstanceID As Long
    Public Property InstanceStartDate As System.Nullable(Of Date)
    Public Property InstanceEndDate As System.Nullable(Of Date)
    Public Property isOneDay As System.Nullable(Of Boolean)
    Public Property isPerpetual As System.Nullable(Of Boolean)
    Public Property EventID As Long
    Public Property EventValue As System.Nullable(Of Long)

    Public Overridable Property [Event] As [Event]

End Class
