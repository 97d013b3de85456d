Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Class used to convert value entered into currency format and update in real time in GUI
''' </summary>
<ValueConversion(GetType(Double), GetType(Decimal))>
Public Class CurencyConverter
    Implements IValueConverter
    ''' <summary>
    ''' Method that converts the value into currency format
    ''' </summary>
    ''' <param name="value">Value to be converted</param>
    ''' <param name="targetType">Type of value (double)</param>
    ''' <param name="culture">Culture (not used)</param>
    ''' <returns>Updated value</returns>
    Public Function Convert(value As Object, targetType As System.Type, parameter As Object,
        culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The text is parsed and formatted with the thread's current culture, and the culture
        ' argument is ignored. Under en-US, 1234.5 gives "$1,234.50". A Nothing value throws here.
        Return CDec(value.ToString()).ToString("C")
    End Function

    ''' <summary>
    ''' Method that convert back the value
    ''' </summary>
    ''' <param name="value">Value to be converted</param>
    ''' <param name="targetType">Type of value (double)</param>
    ''' <param name="culture">Culture (not used)</param>
    ''' <returns>Pattern value</returns>
    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object,
        culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Try
            ' Currency text such as "$1,234.50" is read back as the Double it shows, 1234.5, with
            ' the thread's current culture, as Convert formats it.
            Return CDbl(value.ToString())

        Catch castEx As InvalidCastException
            ' Non-numeric text makes CDbl throw InvalidCastException. The user is told and Nothing
            ' is returned.
            MessageBox.Show(value & " is not a valid amount.", "Wrong amount", MessageBoxButton.OK, MessageBoxImage.Error)
        Catch ex As Exception
            ' Other failures, such as overflow or a Nothing value, show the raw message and also
            ' return Nothing.
            MsgBox(ex.Message)
        End Try

        Return Nothing
    End Function
End Class
