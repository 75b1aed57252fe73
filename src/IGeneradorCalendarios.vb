Imports System.IO

''' <summary>
''' Calendarios en texto: un mes como array o como hoja, el año entero, y su grabación a fichero.
''' </summary>
Public Interface IGeneradorCalendarios
    Function GeneraCalendarioMensualAsArray(año As Integer, numeroMes As Integer) As String(,)
    Function GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(año As Integer, numeroMes As Integer) As String
    Sub SaveCalendario(nombreFichero As FileInfo, año As Integer, numeroMes As Integer)
    Sub SaveCalendario(nombreFichero As FileInfo, año As Integer)
    Function GetCalendario(año As Integer) As String
End Interface
