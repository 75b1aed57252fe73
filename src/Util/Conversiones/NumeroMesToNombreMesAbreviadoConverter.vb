' Converts a month number from 1 to 12 into its three-letter Spanish abbreviation and back, for
' WPF bindings. A second Convert overload maps NombreMesAbreviadoE values to the same texts, but
' the binding entry points use only the integer overload. ConvertBack upper-cases its input before
' matching, so abbreviations are accepted in any letter case. Any exception in the IValueConverter
' members becomes DependencyProperty.UnsetValue.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Conversiones

<ValueConversion(GetType(Integer), GetType(String))>
Friend Class NumeroMesToNombreMesAbreviadoConverter
    Implements IValueConverter
    Implements IDisposable

    Private _disposedValue As Boolean

    Public Function Convert(numeroMes As Integer) As String

        Dim mesAbreviado As String = String.Empty

        ' Example: 8 gives "Ago", which ConvertBack maps back to 8. Any number outside 1 to 12,
        ' including 0, throws.
        Select Case numeroMes
            Case 1
                mesAbreviado = "Ene"
            Case 2
                mesAbreviado = "Feb"
            Case 3
                mesAbreviado = "Mar"
            Case 4
                mesAbreviado = "Abr"
            Case 5
                mesAbreviado = "May"
            Case 6
                mesAbreviado = "Jun"
            Case 7
                mesAbreviado = "Jul"
            Case 8
                mesAbreviado = "Ago"
            Case 9
                mesAbreviado = "Sep"
            Case 10
                mesAbreviado = "Oct"
            Case 11
                mesAbreviado = "Nov"
            Case 12
                mesAbreviado = "Dic"
            Case Else
                Throw New ArgumentOutOfRangeException("numeroMes", numeroMes, "El numero que representa a un mes debe estar comprendido entre 1(Enero) y 12(Diciembre)")
        End Select

        Return mesAbreviado
    End Function

    Public Function Convert(valorEnumerado As NombreMesAbreviadoE) As String

        Dim mesAbreviado As String = String.Empty

        ' Each named NombreMesAbreviadoE member maps to its text. Any other value of the enum,
        ' such as an undefined number cast to it, raises InvalidEnumArgumentException carrying the
        ' value and the enum type.
        Select Case valorEnumerado
            Case NombreMesAbreviadoE.Ene
                mesAbreviado = "Ene"

            Case NombreMesAbreviadoE.Feb
                mesAbreviado = "Feb"

            Case NombreMesAbreviadoE.Mar
                mesAbreviado = "Mar"


            Case NombreMesAbreviadoE.Abr
                mesAbreviado = "Abr"


            Case NombreMesAbreviadoE.May
                mesAbreviado = "May"

            Case NombreMesAbreviadoE.Jun
                mesAbreviado = "Jun"

            Case NombreMesAbreviadoE.Jul
                mesAbreviado = "Jul"


            Case NombreMesAbreviadoE.Ago
                mesAbreviado = "Ago"

            Case NombreMesAbreviadoE.Sep
                mesAbreviado = "Sep"


            Case NombreMesAbreviadoE.Oct
                mesAbreviado = "Oct"

            Case NombreMesAbreviadoE.Nov
                mesAbreviado = "Nov"

            Case NombreMesAbreviadoE.Dic
                mesAbreviado = "Dic"
            Case Else
                Throw New InvalidEnumArgumentException("valorEnumerado", valorEnumerado, valorEnumerado.GetType())
        End Select

        Return mesAbreviado

    End Function
    Public Function ConvertBack(nombreAbreviadoMes As String) As Integer
        Dim numeroMes As Integer = 0

        Dim nombreAbreviadoMesMayus As String
        ' Upper-casing lets "ago", "Ago" and "AGO" all reach the "AGO" case and return 8. A
        ' Nothing argument fails here with NullReferenceException before any case is tried.
        nombreAbreviadoMesMayus = nombreAbreviadoMes.ToUpper

        Select Case nombreAbreviadoMesMayus
            Case "ENE"
                numeroMes = 1

            Case "FEB"
                numeroMes = 2

            Case "MAR"
                numeroMes = 3

            Case "ABR"
                numeroMes = 4

            Case "MAY"
                numeroMes = 5


            Case "JUN"
                numeroMes = 6


            Case "JUL"
                numeroMes = 7

            Case "AGO"
                numeroMes = 8

            Case "SEP"
                numeroMes = 9

            Case "OCT"
                numeroMes = 10

            Case "NOV"
                numeroMes = 11

            Case "DIC"
                numeroMes = 12

            Case Else
                Throw New ArgumentOutOfRangeException("nombreAbreviadoMes", nombreAbreviadoMes, "El nombre del mes, debe ser necesariamente uno de los siguientes: _
                                                       Ene, Feb, Mar, Abr, May, Jun, Jul, Ago, Sep, Oct, Nov, Dic")

        End Select

        Return numeroMes
    End Function

#Region "IValueConverter"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' This calls the integer overload, so bound values must convert to Integer; bindings
            ' never reach the enum overload.
            Return Convert(CType(value, Integer))    'lo transformamos
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' Nothing or unknown text ends in UnsetValue, because the typed ConvertBack throws for
            ' both.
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
        ' There is nothing to release, so disposing only records the flag, and later calls change
        ' nothing further.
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
