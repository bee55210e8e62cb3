Imports System.Runtime.CompilerServices

Imports System.Windows

Module Extensions

    <Extension()>
    Public Sub DoRender(uc As FrameworkElement)
        ' Measure must run before Arrange, because Arrange uses DesiredSize, which Measure sets;
        ' the unbounded size lets the element report its full natural size, and Arrange then
        ' places it at the origin with exactly that size.
        uc.Measure(New Size(Double.MaxValue, Double.MaxValue))
        uc.Arrange(New Rect(New Point(0, 0), uc.DesiredSize))
        uc.UpdateLayout()
    End Sub

    <Extension()>
    Public Function WeekOfYear(dte As Date) As Integer
        Dim calendar As New System.Globalization.GregorianCalendar
        ' FirstDay counts the week holding 1 January as week 1, with weeks starting on Monday; if
        ' 1 January is a Sunday, it is week 1 and Monday 2 January is week 2.
        Return calendar.GetWeekOfYear(dte, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
    End Function

    <Extension()>
    Public Function IsSomething(obj As Object) As Boolean
        ' Negation of IsNothing; the regression output uses it to skip coefficients that have no
        ' t-test.
        If IsNothing(obj) Then Return False
        Return True
    End Function

    <Extension()>
    Public Function IsNothingO(obj As Object) As Boolean
        Return IsNothing(obj)
    End Function

    <Extension()>
    Function Name(dayValue As DayOfWeek) As String
        ' Returns fixed English names regardless of culture, so they match the hidden weekday
        ' columns and GetDayOfWeek; an out-of-range value such as -1 gives "".
        Select Case dayValue
            Case DayOfWeek.Monday
                Return "Monday"

            Case DayOfWeek.Tuesday
                Return "Tuesday"

            Case DayOfWeek.Wednesday
                Return "Wednesday"

            Case DayOfWeek.Thursday
                Return "Thursday"

            Case DayOfWeek.Friday
                Return "Friday"

            Case DayOfWeek.Saturday
                Return "Saturday"

            Case DayOfWeek.Sunday
                Return "Sunday"

            Case Else
                Return ""
        End Select
    End Function

    <Extension()>
    Function ToDictionary(t As Type) As IDictionary(Of String, Integer)
        If t Is Nothing Then
            Throw New NullReferenceException()
        End If

        If t.IsEnum = False Then
            Throw New InvalidCastException("object is not an Enumeration")
        End If

        ' GetNames and GetValues are both ordered by underlying value, so index i pairs each name
        ' with its own value; CInt throws OverflowException for values outside the Integer range.
        Dim names As String() = [Enum].GetNames(t)
        Dim values As Array = [Enum].GetValues(t)
        Dim dict As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()

        For i As Integer = 0 To names.Count() - 1

            dict.Add(names(i), CInt(values(i)))
        Next

        Return dict
    End Function

    <Extension()>
    Public Function GetColumnValues(dt As DataTable, ColumnName As String) As List(Of Double)
        ' Each row's cell is converted with CDbl, so a DBNull or non-numeric cell throws
        ' InvalidCastException; a table with no rows gives an empty list.
        Return (From col In dt.Rows() Select CDbl(col(ColumnName))).ToList
    End Function

    <Extension()>
    Public Function IsDayOfWeek(day As String) As Boolean
        Select Case day
            Case "Sunday" : Return True
            Case "Monday" : Return True
            Case "Tuesday" : Return True
            Case "Wednesday" : Return True
            Case "Thursday" : Return True
            Case "Friday" : Return True
            Case "Saturday" : Return True
            Case Else : Return False
        End Select
    End Function

    <Extension()>
    Public Sub CloseTab(uc As System.Windows.Controls.UserControl)
        ' The control must sit directly in a RadDocumentPane inside a RadPaneGroup; otherwise
        ' CType throws InvalidCastException.
        Dim fromtab As Telerik.Windows.Controls.RadDocumentPane = CType(uc.Parent, Telerik.Windows.Controls.RadDocumentPane)
        Dim fromtabgroup As Telerik.Windows.Controls.RadPaneGroup = CType(fromtab.Parent, Telerik.Windows.Controls.RadPaneGroup)
        fromtabgroup.Items.Remove(fromtab)
    End Sub

    <Extension()>
    Public Function GetDayOfWeek(day As String) As DayOfWeek
        Select Case day
            Case "Sunday" : Return DayOfWeek.Sunday
            Case "Monday" : Return DayOfWeek.Monday
            Case "Tuesday" : Return DayOfWeek.Tuesday
            Case "Wednesday" : Return DayOfWeek.Wednesday
            Case "Thursday" : Return DayOfWeek.Thursday
            Case "Friday" : Return DayOfWeek.Friday
            Case "Saturday" : Return DayOfWeek.Saturday
        End Select
        ' Any unrecognised string falls back to Sunday, so check IsDayOfWeek first when Sunday
        ' must be told apart from bad input.
        Return DayOfWeek.Sunday
    End Function

    <Extension()>
    Public Function ToObservableCollection(Of T)(enumerable As IEnumerable(Of T)) As System.Collections.ObjectModel.ObservableCollection(Of T)
        ' Items are copied in enumeration order, walking the source once.
        Dim tmp = New ObjectModel.ObservableCollection(Of T)()
        For Each item In enumerable : tmp.Add(item) : Next
        Return tmp
    End Function

End Module
