' Converts a weekday number, from 1 for Monday to 7 for Sunday, into a one-letter Spanish
' abbreviation and back, for use in WPF bindings. The strongly typed Convert and ConvertBack hold
' the mapping and throw on input outside it. The IValueConverter members wrap them and turn any
' failure into DependencyProperty.UnsetValue.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Conversiones

<ValueConversion(GetType(Integer), GetType(String))>
Friend Class NumeroDiaSemanaToAbreviaturaDiaConverter
    Implements IValueConverter
    Implements IDisposable

    ''' <summary>
    ''' Dispose sets this flag, and only the guard in Dispose(disposing) reads it.
    ''' </summary>
    Private _disposedValue As Boolean

    Public Function Convert(numeroDiaSemana As Integer) As String

        Dim stringDiaSemana As String = String.Empty
        ' 3 maps to "X" because "M" is already taken by 2, so each letter leads back to exactly
        ' one number.
        Select Case numeroDiaSemana
            Case 1
                stringDiaSemana = "L"
            Case 2
                stringDiaSemana = "M"
            Case 3
                stringDiaSemana = "X"
            Case 4
                stringDiaSemana = "J"
            Case 5
                stringDiaSemana = "V"
            Case 6
                stringDiaSemana = "S"
            Case 7
                stringDiaSemana = "D"
            Case Else
                Throw New ArgumentOutOfRangeException("numeroDiaSemana", numeroDiaSemana, "El día de la semana debe estar comprendido entre 1(lunes) y 7 (Domingo)")
        End Select

        Return stringDiaSemana
    End Function

    Public Function ConvertBack(abreviaturaDiaSemana As String) As Integer
        Dim diaSemana As Integer = 0
        ' The input is matched against the capital letters as given, with no upper-casing or
        ' trimming applied first.
        Select Case abreviaturaDiaSemana
            Case "L"
                diaSemana = 1
            Case "M"
                diaSemana = 2
            Case "X"
                diaSemana = 3
            Case "J"
                diaSemana = 4
            Case "V"
                diaSemana = 5
            Case "S"
                diaSemana = 6
            Case "D"
                diaSemana = 7
            Case Else
                Throw New ArgumentOutOfRangeException("abreviaturaDiaSemana", abreviaturaDiaSemana, "la Abreviatura del día de la semana, debe ser necesariamente uno de los siguientes caracteres, [L,M,X,J,V,S,D]")
        End Select
        Return diaSemana
    End Function

#Region "IValueConverter"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' CType accepts any value VB can convert to Integer, such as a numeric string. Nothing
            ' becomes 0, which is out of range and ends as UnsetValue.
            Return Convert(CType(value, Integer))
        Catch ex As Exception
            ' UnsetValue tells the binding that no value was produced, so it falls back rather
            ' than showing a result.
            Return DependencyProperty.UnsetValue
        End Try

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Return ConvertBack(CType(value, String))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function
#End Region

#Region "IDisposable Support"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
            End If
        End If
        ' There is nothing to release, so disposing only records the flag, and repeated calls
        ' change nothing further.
        _disposedValue = True
    End Sub


    ' Visual Basic agregó este código para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
