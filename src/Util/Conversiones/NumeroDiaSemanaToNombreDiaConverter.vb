' Converts a weekday number, from 1 for Monday to 7 for Sunday, into its full Spanish name and
' back, for WPF bindings. Before matching, ConvertBack upper-cases the incoming text, removes the
' accents on A and E, and trims it, so it accepts more spellings than Convert produces. The
' IValueConverter members delegate to the typed methods and return DependencyProperty.UnsetValue
' on any exception.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Conversiones

<ValueConversion(GetType(Integer), GetType(String))>
Friend Class NumeroDiaSemanaToNombreDiaConverter
    Implements IValueConverter
    Implements IDisposable

    Private _disposedValue As Boolean

    Public Function Convert(numeroDiaSemana As Integer) As String

        ' Every case either assigns a name or throws, so this empty default is never returned.
        Dim nombreDia As String = String.Empty

        ' The output keeps its accents, as in "Miércoles" and "Sábado". ConvertBack strips them
        ' again, so a round trip returns the same number.
        Select Case numeroDiaSemana
            Case 1
                nombreDia = "Lunes"
            Case 2
                nombreDia = "Martes"
            Case 3
                nombreDia = "Miércoles"
            Case 4
                nombreDia = "Jueves"
            Case 5
                nombreDia = "Viernes"
            Case 6
                nombreDia = "Sábado"
            Case 7
                nombreDia = "Domingo"
            Case Else
                Throw New ArgumentOutOfRangeException("numeroDiaSemana", numeroDiaSemana, "El día de la semana debe estar comprendido entre 1(lunes) y 7 (Domingo)")
        End Select

        Return nombreDia
    End Function

    Public Function ConvertBack(paramNombreDiaSemana As String) As Integer
        Dim numeroDiaSemana As Integer = 0

        ' Blank input is replaced with text that matches no day, so it ends in the
        ' ArgumentOutOfRangeException below instead of failing on ToUpper of Nothing.
        If (String.IsNullOrWhiteSpace(paramNombreDiaSemana)) Then
            paramNombreDiaSemana = "Cadena_Empty"
        End If

        Dim nombreDiaSemana As String
        nombreDiaSemana = paramNombreDiaSemana.ToUpper()
        ' Accents are replaced after ToUpper, so á, Á, é and É are all handled.
        nombreDiaSemana = nombreDiaSemana.Replace("Á"c, "A"c)
        nombreDiaSemana = nombreDiaSemana.Replace("É"c, "E"c)
        ' Example: " miércoles " becomes " MIÉRCOLES ", then " MIERCOLES ", then "MIERCOLES" after
        ' Trim, which maps to 3. The second ToUpper leaves text that is already upper-case
        ' unchanged.
        nombreDiaSemana = nombreDiaSemana.Trim().ToUpper()


        Select Case nombreDiaSemana
            Case "LUNES"
                numeroDiaSemana = 1
            Case "MARTES"
                numeroDiaSemana = 2
            Case "MIERCOLES"
                numeroDiaSemana = 3
            Case "JUEVES"
                numeroDiaSemana = 4
            Case "VIERNES"
                numeroDiaSemana = 5
            Case "SABADO"
                numeroDiaSemana = 6
            Case "DOMINGO"
                numeroDiaSemana = 7
            Case Else
                ' The exception reports the caller's original text, not the normalised form.
                Throw New ArgumentOutOfRangeException("NombreDelDiaDeLaSamana", paramNombreDiaSemana, "El nombre del día de la semana, debe ser necesariamente uno de los siguientes caracteres, [Lunes,Martes,Miércoles,Jueves,Viernes,Sábado,Domingo]")
        End Select

        Return numeroDiaSemana
    End Function

#Region "IValueConverter"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' Nothing, a value that cannot become an Integer, or a number outside 1 to 7 all end
            ' in UnsetValue.
            Return Convert(CType(value, Integer))    'lo transformamos
        Catch ex As Exception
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
        ' There is nothing to release, so disposing only records the flag.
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
