Imports System.DayOfWeek
Public Class DayOfWeekSet

    ''' <summary>
    ''' Returns the DayOfWeek names in declaration order, Sunday through Saturday, as a new list on
    ''' each read.
    ''' </summary>
    Public ReadOnly Property DayOfWeekList As List(Of String)
        Get
            Return GetType(DayOfWeek).GetEnumNames.ToList
        End Get
    End Property

End Class
