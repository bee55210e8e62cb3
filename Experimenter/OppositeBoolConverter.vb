Imports System.Globalization
Imports System.Windows.Data
Public Class OppositeBoolConverter
    Implements IValueConverter

    ''' <summary>
    ''' Negates the value after CBool, so False, 0 or Nothing give True, while True or any non-zero
    ''' number gives False. Text that CBool cannot convert throws.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If CBool(value) = False Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ConvertBack is empty and returns Nothing, so this converter is one-way only.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

    End Function

End Class
