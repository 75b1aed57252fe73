' Assembly attribute holding a build date parsed from its constructor string.
Imports System.Reflection

<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(paramFechaCompilacion As String)
        ' DateTime.Parse throws FormatException when the string is not a recognizable date.
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)

    End Sub
End Class
