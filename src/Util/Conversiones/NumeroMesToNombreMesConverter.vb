' Converts a month number from 1 to 12 into the full Spanish month name and back, for WPF
' bindings. ConvertBack compares the upper-cased input with upper-cased month names, so letter
' case does not matter, but spelling and surrounding spaces do. The IValueConverter members wrap
' the typed methods and return DependencyProperty.UnsetValue on any exception.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Conversiones

<ValueConversion(GetType(Integer), GetType(String))>
Friend Class NumeroMesToNombreMesConverter
    Implements IValueConverter
    Implements IDisposable

    ''' <summary>
    ''' Dispose sets this flag, and only the guard in Dispose(disposing) reads it.
    ''' </summary>
    Private _disposedValue As Boolean


    ''' <summary>
    ''' Devuelve el nombre completo de un mes Ej Enero
    ''' </summary>
    ''' <param name="numeroMes">es el Número que representa al mes (1-12), devuelve el nombre completo del mes Ej, Enero, Febrero</param>
    Public Function Convert(numeroMes As Integer) As String

        ' Any number outside 1 to 12, including 0, throws rather than returning this empty
        ' default.
        Dim nombreMes As String = String.Empty

        Select Case numeroMes
            Case 1
                nombreMes = "Enero"
            Case 2
                nombreMes = "Febrero"
            Case 3
                nombreMes = "Marzo"
            Case 4
                nombreMes = "Abril"
            Case 5
                nombreMes = "Mayo"
            Case 6
                nombreMes = "Junio"
            Case 7
                nombreMes = "Julio"
            Case 8
                nombreMes = "Agosto"
            Case 9
                nombreMes = "Septiembre"
            Case 10
                nombreMes = "Octubre"
            Case 11
                nombreMes = "Noviembre"
            Case 12
                nombreMes = "Diciembre"
            Case Else
                Throw New ArgumentOutOfRangeException("numeroMes", numeroMes, "El numero que representa a un mes debe estar comprendido entre 1(Enero) y 12(Diciembre)")
        End Select

        Return nombreMes

    End Function


    Public Function ConvertBack(nombreMes As String) As Integer
        Dim retorno As Integer = 0


        Dim nombreMesEnMayus As String
        ' Nothing input fails here with NullReferenceException; when it comes through a binding,
        ' that exception is caught and becomes UnsetValue.
        nombreMesEnMayus = nombreMes.ToUpper

        ' Each case upper-cases its literal the same way as the input, so both sides follow the
        ' same casing rules. Example: "septiembre" becomes "SEPTIEMBRE", which equals
        ' "Septiembre".ToUpper(), and 9 is returned. No trimming is done, so " Enero" throws.
        Select Case nombreMesEnMayus
            Case "Enero".ToUpper()
                retorno = 1
            Case "Febrero".ToUpper()
                retorno = 2
            Case "Marzo".ToUpper()
                retorno = 3
            Case "Abril".ToUpper()
                retorno = 4
            Case "Mayo".ToUpper()
                retorno = 5
            Case "Junio".ToUpper()
                retorno = 6
            Case "Julio".ToUpper()
                retorno = 7
            Case "Agosto".ToUpper()
                retorno = 8
            Case "Septiembre".ToUpper()
                retorno = 9
            Case "Octubre".ToUpper()
                retorno = 10
            Case "Noviembre".ToUpper()
                retorno = 11
            Case "Diciembre".ToUpper()
                retorno = 12
            Case Else
                Throw New ArgumentOutOfRangeException("nombreMes", nombreMes, "El nombre del mes, debe ser necesariamente uno de los siguientes: _
                                                      Enero, Febrero, Marzo, Abril, Mayo, Junio, Julio, Agosto, Septiembre, Octubre, Noviembre, Diciembre")

        End Select

        Return retorno

    End Function

#Region "IValueConverter"


    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' A value VB cannot convert to Integer, or one outside 1 to 12, yields UnsetValue,
            ' which the binding treats as no value.
            Return Convert(CType(value, Integer))    'lo transformamos
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' Unknown or differently spelled month text makes the typed ConvertBack throw, and the
            ' result is UnsetValue.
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
