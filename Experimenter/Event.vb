' Entity for one experiment, keyed by EventID, that owns its occurrences and its prediction links;
' both collections start as empty sets, so a new object never begins with Nothing there.
Imports System
Imports System.Collections
Imports System.Collections.Generic

Public Class [Event]
    Public Property EventID As Long
    Public Property EventName As String
    Public Overridable Property Event_Instances As ICollection(Of Event_Instances) = New HashSet(Of Event_Instances)
    Public Overridable Property Prediction_Events As ICollection(Of Prediction_Events) = New HashSet(Of Prediction_Events)

End Class
