' A binding converter that reports whether a bound value holds any text. Database nulls and empty
' strings give False, and anything else gives True. Only the forward direction is implemented.
Imports System.Windows.Data
Imports System.Globalization

Namespace DataConverters
<ValueConversion(GetType(Double), GetType(Double))>
Public Class ConvertersCellHasData
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        'Returns TRUE if TRUE causes bindings to resolve
        If (IsDBNull(value)) Then Return False

        ' CStr of Nothing gives Nothing, and VB compares that as equal to an empty string, so a
        ' null value also ends up as False.
        Dim field As String = CStr(value)
        If (field = "") Then Return False

        Return True
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Any binding that tries to write a value back through this converter will throw, so such
        ' bindings have to be one-way.
        Throw New NotImplementedException
    End Function
End Class
End Namespace
