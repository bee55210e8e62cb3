Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Public Class BoolToOppositeVisibility
    Implements IValueConverter

    ''' <summary>
    ''' Inverse of BoolToVisibility: True collapses the element, and any other value, including
    ''' False, makes it visible.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = True Then
            Return Visibility.Collapsed
        Else
            Return Visibility.Visible
        End If

    End Function

    ''' <summary>
    ''' ConvertBack is empty and returns Nothing, so this converter suits one-way bindings only.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

    End Function
End Class
