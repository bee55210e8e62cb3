Imports System.Globalization
Imports System.Windows.Data
Public Class PositiveNegativeBool
    Implements IValueConverter

    ''' <summary>
    ''' Returns True only when the value, read as text, parses to a number above zero. For example,
    ''' "2.5" gives True, while "0", "-1" and "abc" give False. Parsing uses the current culture.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim val As String = value
        Dim doubleval As Double
        If Double.TryParse(val, doubleval) AndAlso doubleval > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' ConvertBack is empty and returns Nothing, so there is no reverse conversion.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

    End Function
End Class
