' Turns a year and month into text calendars laid out as fixed-width lines, and writes them to
' strings or files. GeneraCalendarioMensualAsArray is the single source of layout: a 6×8 grid of
' week numbers and Monday-first day cells, checked for range. The two text formatters read that
' grid, one as eight compact lines and one as a boxed sheet. GetCalendario and the SaveCalendario
' overloads build on the compact form, stacking three months per band for a whole year and adding
' a UTC-stamped footer. Nothing is kept between calls except a disposed flag, so the methods can
' be called in any order.
Option Explicit On
Imports System.Globalization
Imports System.IO
Imports HerramientaCalendarios2022.Util

Public Class GeneradorCalendarios
    Implements IDisposable
    Implements IGeneradorCalendarios

    ''' <summary>
    ''' Folder used by the overloads that build their own file name; it is joined to the name by
    ''' plain formatting, so it needs its trailing backslash.
    ''' </summary>
    Private Const DIRECTORIO_POR_DEFECTO As String = "F:\Calendarios\"

    ''' <summary>
    ''' Fixed version text that GetTextoPieCalendario prints in every footer.
    ''' </summary>
    Public Shared ReadOnly Property ProductVersion() As String
        Get
            Return "2017.11.22.1025"
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Genera el calendario de un mes
    ''' </summary>
    ''' <param name="año">entre 1,9999</param>
    ''' <param name="numeroMes">entre 1 y 12</param>
    ''' <returns>
    '''  un array [6 x 8] de cadenas de caracteres, semanas X 
    '''  de dias de la semana + el numero de semana al principio de cada semana
    ''' </returns>
    Public Function GeneraCalendarioMensualAsArray(año As Integer, numeroMes As Integer) As String(,) Implements IGeneradorCalendarios.GeneraCalendarioMensualAsArray
        ' Limits match the year range DateTime accepts, so building dates for any valid month
        ' below cannot throw on the year; the month check that follows does the same for the
        ' month.
        If (año < 1 OrElse año > 9999) Then
            Throw New ArgumentOutOfRangeException("año", año, "El valor del año debe estar comprendido entre 1 y 9999")
        End If

        If (numeroMes < 1 Or numeroMes > 12) Then
            Throw New ArgumentOutOfRangeException("numeroMes", numeroMes, "El valor numérico del mes debe estar comprendido entre 1 y 12")
        End If




        ' las filas son los dias del mes que corresponden a cada semana
        ' la primera columna es el numero de semana
        Dim calendarioMensual(5, 7) As String
        ' Every one of the 48 cells is set to String.Empty rather than left as Nothing, because
        ' this method tests .Length and callers compare cells to String.Empty or format them.
        Dim i, j As Integer

        ' pongo el calendario a vacio
        For i = calendarioMensual.GetLowerBound(0) To calendarioMensual.GetUpperBound(0)
            For j = calendarioMensual.GetLowerBound(1) To calendarioMensual.GetUpperBound(1)
                calendarioMensual(i, j) = String.Empty
            Next
        Next


        Dim primerDelMes As New DateTime(año, numeroMes, 1)


        ' DayOfWeek gives Sunday as 0; moving it to 7 makes 1..7 mean Monday..Sunday, which is
        ' both the weekday and the grid column of day 1.
        Dim primerDiaDeLaSemana As Integer = CInt(primerDelMes.DayOfWeek)
        If (primerDiaDeLaSemana = 0) Then
            primerDiaDeLaSemana = 7
        End If
        Dim ultimoDiaDelMes As Integer = DateTime.DaysInMonth(año, numeroMes)

        Dim diaActualDelMes As Integer = 1

        ' Day 1 goes into the column of its weekday. For example, a month starting on Wednesday
        ' gives 3, so days 01..05 fill row 0 columns 3..7 and row 1 starts with 06 in column 1.
        Dim columnaActual As Integer = primerDiaDeLaSemana

        ' Relleno el calendario mensual
        For f As Integer = calendarioMensual.GetLowerBound(0) To calendarioMensual.GetUpperBound(0)
            ' Each row is filled up to column 7, and the next one restarts at column 1. Exit For
            ' leaves both loops once the last day is written. The worst case, a 31-day month
            ' starting on Sunday, uses row 0 column 7 and then rows 1..5, so six rows are always
            ' enough.
            Do Until columnaActual > calendarioMensual.GetUpperBound(1)
                calendarioMensual(f, columnaActual) = String.Format("{0:00}", diaActualDelMes)
                columnaActual = columnaActual + 1
                diaActualDelMes = diaActualDelMes + 1
                If (diaActualDelMes > ultimoDiaDelMes) Then
                    Exit For
                End If
            Loop
            ' esta es la siguiente fila
            columnaActual = calendarioMensual.GetLowerBound(1) + 1
        Next





        ' Los numeros de semana se calculan con la cultura actual de la máquina

        Dim formatInfo As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
        ' Week numbers follow the current culture's calendar, CalendarWeekRule and FirstDayOfWeek,
        ' while the columns are always Monday-first, so the same month can get different week
        ' numbers on machines with different cultures.
        Dim calendario As Calendar = formatInfo.Calendar

        ' Esto solo lo quiero para generar la primera semana del mes
        Dim primeraSemanaDelMes As Integer = calendario.GetWeekOfYear(New DateTime(año, numeroMes, 1), formatInfo.CalendarWeekRule, formatInfo.FirstDayOfWeek)

        ' Row 0 may begin mid-week, so its number is taken from day 1 itself.
        calendarioMensual(0, 0) = String.Format("{0:00}", primeraSemanaDelMes)


        ' correccion para calcular el numero de semana a partir del siguiente lunes
        Dim siguienteLunesDeCorreccion As Integer = 0
        ' Gives the day of the first Monday after day 1, which is 9 minus the weekday of day 1,
        ' and that Monday is always the first cell of row 1. For example, Saturday (6) gives day
        ' 3; Monday (1) gives day 8, because row 0 already began on day 1.
        Select Case primerDiaDeLaSemana
            Case 7
                siguienteLunesDeCorreccion = 2
            Case 6
                siguienteLunesDeCorreccion = 3
            Case 5
                siguienteLunesDeCorreccion = 4
            Case 4
                siguienteLunesDeCorreccion = 5
            Case 3
                siguienteLunesDeCorreccion = 6
            Case 2
                siguienteLunesDeCorreccion = 7
            Case 1
                siguienteLunesDeCorreccion = 8
            Case Else
                Throw New ArgumentException("este error no debe producirse nunca")
        End Select


        Dim segundaSemanaDelMes As Integer = calendario.GetWeekOfYear(New DateTime(año, numeroMes, siguienteLunesDeCorreccion), formatInfo.CalendarWeekRule, formatInfo.FirstDayOfWeek)

        calendarioMensual(1, 0) = String.Format("{0:00}", segundaSemanaDelMes)

        ' Each later row starts on the Monday seven days after the previous row's Monday, and the
        ' loop stops once that Monday is past the month's end. For example, a 30-day month
        ' starting Wednesday has Mondays on 6, 13, 20 and 27 in rows 1..4, so row 5 stays with no
        ' days and no week number.
        Dim siguienteLunes As Integer = siguienteLunesDeCorreccion + 7
        Dim numeroSemana As Integer
        Dim filaNumeroSemana As Integer = 2
        Do Until siguienteLunes > ultimoDiaDelMes

            numeroSemana = calendario.GetWeekOfYear(New DateTime(año, numeroMes, siguienteLunes), formatInfo.CalendarWeekRule, formatInfo.FirstDayOfWeek)

            If (calendarioMensual(filaNumeroSemana, 1).Length > 0) Then
                calendarioMensual(filaNumeroSemana, 0) = String.Format("{0:00}", numeroSemana)
            End If

            siguienteLunes = siguienteLunes + 7
            filaNumeroSemana = filaNumeroSemana + 1
        Loop

        Return calendarioMensual
    End Function

    ''' <summary>
    ''' Renders the grid as eight text lines: title, weekday header, then one line per grid row.
    ''' GetCalendario places three months side by side, so every line is meant to be 26 characters
    ''' wide.
    ''' </summary>
    Private Function GeneraCalendarioMensualPorSemanasAsArrayCadena(año As Integer,
                                                numeroMes As Integer) As String()

        Dim cm(,) As String = Me.GeneraCalendarioMensualAsArray(año, numeroMes)

        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        Dim formatoNumSemana As String = "[{0,2}]|"
        Dim formatoSemanaVacia As String = "    |"
        Dim formatoDiaSemanaVacio As String = "{0,2}|"
        ' Twenty-six is the width of a filled week line, "[ww]|" (5 characters) plus seven "dd|"
        ' cells (21), so blank rows keep neighbouring months aligned.
        Dim celdaDeNumerodeSemanaVacia As New String(" "c, 26)

        Dim sbCalendarioResultado(7) As String

        For i As Integer = LBound(sbCalendarioResultado) To UBound(sbCalendarioResultado)
            sbCalendarioResultado(i) = String.Empty
        Next

        Using convertirNumero2NombreMes As New Conversiones.NumeroMesToNombreMesConverter
            ' The title comes to 5 + 1 + 12 + 2 + 4 + 2 = 26 characters when the month name fits
            ' in 12; a longer name widens this line.
            sbCalendarioResultado(0) = String.Format(fmtInteger,
                                                     "{0} {1,-12} [{2,4}]|",
                                                     formatoSemanaVacia,
                                                     convertirNumero2NombreMes.Convert(numeroMes),
                                                     año)
        End Using

        sbCalendarioResultado(1) = formatoSemanaVacia
        Dim diaDeSemana As Integer
        Dim filaResultado As Integer
        Using convert As New Conversiones.NumeroDiaSemanaToAbreviaturaDiaConverter
            For diaDeSemana = 1 To 7
                ' Each abbreviation is padded to at least two characters plus "|", so the header
                ' reaches 26 characters only when every abbreviation is at most two characters
                ' long.
                sbCalendarioResultado(1) += String.Format(fmtInteger, formatoDiaSemanaVacio, convert.Convert(diaDeSemana))
            Next
        End Using

        For i As Integer = cm.GetLowerBound(0) To cm.GetUpperBound(0)
            filaResultado = i + 2
            ' Rows 0 and 1 always get a week number, and a later row gets one whenever its Monday
            ' exists, so an empty number means an empty row and the whole line is blanked.
            If (cm(i, 0) = String.Empty) Then
                sbCalendarioResultado(filaResultado) = celdaDeNumerodeSemanaVacia

            Else
                sbCalendarioResultado(filaResultado) += String.Format(fmtInteger, formatoNumSemana, cm(i, 0))
                For j As Integer = cm.GetLowerBound(1) + 1 To cm.GetUpperBound(1)
                    sbCalendarioResultado(filaResultado) += String.Format(fmtInteger, formatoDiaSemanaVacio, cm(i, j))

                Next
            End If
        Next

        Return sbCalendarioResultado

    End Function
    ''' <summary>
    ''' Builds one large sheet as a single string: a box-drawn grid of eight 11-character columns
    ''' (week plus seven days), with eight blank ruled lines under each week row.
    ''' </summary>
    Public Function GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(año As Integer,
                                                             numeroMes As Integer) As String Implements IGeneradorCalendarios.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena

        Dim cm As String(,) = Me.GeneraCalendarioMensualAsArray(año, numeroMes)
        Dim anchoCelda As Integer = 11
        Dim anchoVentana As Integer = 8

        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        Dim formatoNumSemana As String = "{0,-" & anchoCelda.ToString() & "}|"
        ' "[ww]" (4) plus 7 spaces plus "|" gives 12 characters, one cell plus its border. Day
        ' cells use the same format, so an empty day prints as "[  ]".
        Dim formatoSemanaVacia As String = "[{0,2}]" & New String(" "c, anchoCelda - 4) & "|"
        Dim celdaDeNumerodeSemanaVacia As String = New String(" "c, anchoCelda) & "|"

        Dim sbCalendarioResultado As New List(Of String)

        Dim h1 As New String(" "c, anchoCelda)
        Dim h2 As New String("─"c, anchoCelda)

        ' Each border has eight segments of 11 "─", matching the week column and the seven day
        ' columns.
        Dim cabeceraAmplia As String = "┌" & h2 & "┬" & h2 & "┬" & h2 & "┬" & h2 & "┬" & h2 & "┬" & h2 & "┬" & h2 & "┬" & h2 & "┐"
        Dim cabeceraActivaEntreSemanas As String = "├" & h2 & "┼" & h2 & "┼" & h2 & "┼" & h2 & "┼" & h2 & "┼" & h2 & "┼" & h2 & "┼" & h2 & "┤"
        Dim filaEnVacio As String = "|" & h1 & "|" & h1 & "|" & h1 & "|" & h1 & "|" & h1 & "|" & h1 & "|" & h1 & "|" & h1 & "|"
        Dim inferior As String = "└" & h2 & "┴" & h2 & "┴" & h2 & "┴" & h2 & "┴" & h2 & "┴" & h2 & "┴" & h2 & "┴" & h2 & "┘"

        sbCalendarioResultado.Add("")
        sbCalendarioResultado.Add("")
        Dim linea As String

        Using convertirNumero2NombreMes As New Conversiones.NumeroMesToNombreMesConverter
            linea = String.Format(fmtInteger,
                                  "|{0} {1,-12} [{2,4}]",
                                  New String(" "c, anchoCelda),
                                  convertirNumero2NombreMes.Convert(numeroMes),
                                  año)
            sbCalendarioResultado.Add(linea)
        End Using

        sbCalendarioResultado.Add(cabeceraAmplia)

        Dim diaDeSemana As Integer

        Using convert As New Conversiones.NumeroDiaSemanaToNombreDiaConverter
            linea = "|"
            ' "Semana" and the full day names are left-aligned to 11 characters; a longer name is
            ' not cut and pushes its border to the right.
            linea += String.Format(fmtInteger, formatoNumSemana, "Semana")
            For diaDeSemana = 1 To 7
                linea += String.Format(fmtInteger, formatoNumSemana, convert.Convert(diaDeSemana))
            Next

            sbCalendarioResultado.Add(linea)

        End Using

        ' All six grid rows are emitted even when empty, so every sheet has 5 heading lines, 6 ×
        ' 10 row lines and 1 bottom border, 66 lines in all.
        For f As Integer = cm.GetLowerBound(0) To cm.GetUpperBound(0)

            sbCalendarioResultado.Add(cabeceraActivaEntreSemanas)

            Using swLinea As New System.IO.StringWriter

                If String.IsNullOrWhiteSpace(cm(f, 0)) Then
                    swLinea.Write("|"c)
                    swLinea.Write(celdaDeNumerodeSemanaVacia)

                Else
                    swLinea.Write("|"c)
                    swLinea.Write(String.Format(fmtInteger, formatoSemanaVacia, cm(f, 0)))
                End If
                For c As Integer = cm.GetLowerBound(1) + 1 To cm.GetUpperBound(1)
                    swLinea.Write(String.Format(fmtInteger, formatoSemanaVacia, cm(f, c)))
                Next

                swLinea.Flush()

                sbCalendarioResultado.Add(swLinea.ToString)

            End Using
            For z As Integer = 1 To anchoVentana
                sbCalendarioResultado.Add(filaEnVacio)
            Next

        Next
        sbCalendarioResultado.Add(inferior)

        ' WriteLine joins the lines with Environment.NewLine, including after the last one.
        Using swResultado As New System.IO.StringWriter
            For Each ff As String In sbCalendarioResultado
                swResultado.WriteLine(ff)
            Next
            swResultado.Flush()
            Return swResultado.ToString()
        End Using

    End Function




    ''' <summary>
    '''  Salva el calendario del mes en el fichero indicado
    ''' </summary>
    ''' <param name="nombreFichero">El fichero o path destino </param>
    ''' <param name="año">Desde 1 hasta 9999</param>
    ''' <param name="numeroMes">Desde 1 hasta 12</param>
    Public Sub SaveCalendario(nombreFichero As System.IO.FileInfo,
                              año As Integer,
                              numeroMes As Integer) Implements IGeneradorCalendarios.SaveCalendario

        ' Writes the eight compact lines, with no footer, replacing any existing file because
        ' append is False. The folder is created first because StreamWriter does not create
        ' missing directories.
        Dim cadenaCalendarioEnArray As String()

        cadenaCalendarioEnArray = Me.GeneraCalendarioMensualPorSemanasAsArrayCadena(año, numeroMes)

        If (Not Directory.Exists(nombreFichero.DirectoryName)) Then
            Directory.CreateDirectory(nombreFichero.DirectoryName)
        End If

        Using swBuffer As New StreamWriter(nombreFichero.FullName, False)
            For i As Integer = cadenaCalendarioEnArray.GetLowerBound(0) To cadenaCalendarioEnArray.GetUpperBound(0)
                swBuffer.WriteLine(cadenaCalendarioEnArray(i))
            Next
            swBuffer.Flush()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a name inside the default folder. For example, year 7 and month 3 give "0007_03_",
    ''' then the converted month name, then "Dos.txt"; "0#" pads single-digit months.
    ''' </summary>
    Public Sub SaveCalendario(año As Integer,
                              numeroMes As Integer)



        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        ' Generando el nombre del fichero por defecto
        Dim nombreFichero As String = String.Empty
        Using convertirNumero2NombreMes2 As New Util.Conversiones.NumeroMesToNombreMesConverter
            nombreFichero = String.Format(fmtInteger,
                                          "{0}{1}_{2}_{3}Dos.txt",
                                          DIRECTORIO_POR_DEFECTO,
                                          año.ToString("0000"),
                                          numeroMes.ToString("0#"),
                                          convertirNumero2NombreMes2.Convert(numeroMes))


        End Using

        SaveCalendario(New System.IO.FileInfo(nombreFichero),
                       año,
                       numeroMes)


    End Sub
    ''' <summary>
    ''' Writes the full-year text from GetCalendario, footer included, replacing any existing file
    ''' and creating the folder when it is missing.
    ''' </summary>
    Public Sub SaveCalendario(nombreFichero As System.IO.FileInfo,
                              año As Integer) Implements IGeneradorCalendarios.SaveCalendario

        Dim calendario As String = Me.GetCalendario(año)

        If (Not Directory.Exists(nombreFichero.DirectoryName)) Then
            Directory.CreateDirectory(nombreFichero.DirectoryName)
        End If

        Using bufferWriter As New StreamWriter(nombreFichero.FullName, False)
            bufferWriter.Write(calendario)
            bufferWriter.Flush()
        End Using
    End Sub
    ''' <summary>
    ''' Uses "&lt;yyyy&gt;_Calendario.txt" in the default folder and delegates to the overload that
    ''' takes a FileInfo.
    ''' </summary>
    Public Sub SaveCalendario(año As Integer)

        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        ' Generando el nombre del fichero por defecto
        Dim nombreFichero As String = String.Empty
        Using convertirNumero2NombreMes2 As New Util.Conversiones.NumeroMesToNombreMesConverter

            nombreFichero = String.Format(fmtInteger,
                                          "{0}{1}_Calendario.txt",
                                          DIRECTORIO_POR_DEFECTO,
                                          año.ToString("0000"))


        End Using

        Me.SaveCalendario(New System.IO.FileInfo(nombreFichero), año)


    End Sub
    ''' <summary>
    ''' Wraps one month's eight lines in two blank lines before and after, then adds the footer.
    ''' </summary>
    Public Function GetCalendario(año As Integer,
                                  numeroMes As Integer) As String

        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        Using swBuffer As New IO.StringWriter(fmtInteger)
            swBuffer.WriteLine()
            swBuffer.WriteLine()

            Dim cadenaCalendarioEnArray As String()
            cadenaCalendarioEnArray = Me.GeneraCalendarioMensualPorSemanasAsArrayCadena(año, numeroMes)
            For i As Integer = cadenaCalendarioEnArray.GetLowerBound(0) To cadenaCalendarioEnArray.GetUpperBound(0)
                swBuffer.WriteLine(cadenaCalendarioEnArray(i))
            Next
            swBuffer.WriteLine()
            swBuffer.WriteLine()
            swBuffer.WriteLine(GeneradorCalendarios.GetTextoPieCalendario())
            swBuffer.Flush()

            Return swBuffer.ToString()
        End Using
    End Function
    ''' <summary>
    ''' Prints a title right-aligned in 52 columns, then takes months in groups of three (1, 4, 7,
    ''' 10). Line i of each of the three arrays goes on one output line, which relies on every month
    ''' returning the same eight entries.
    ''' </summary>
    Public Function GetCalendario(año As Integer) As String Implements IGeneradorCalendarios.GetCalendario

        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture


        Using swBuffer As New System.IO.StringWriter(fmtInteger)
            swBuffer.WriteLine()
            swBuffer.WriteLine("{0,52} {1}",
                               "Calendario del año",
                               año)
            swBuffer.WriteLine()
            swBuffer.WriteLine()
            For numeroMes As Integer = 1 To 12 Step 3
                Dim c1() As String = Me.GeneraCalendarioMensualPorSemanasAsArrayCadena(año, numeroMes)
                Dim c2() As String = Me.GeneraCalendarioMensualPorSemanasAsArrayCadena(año, numeroMes + 1)
                Dim c3() As String = Me.GeneraCalendarioMensualPorSemanasAsArrayCadena(año, numeroMes + 2)
                For i As Integer = c1.GetLowerBound(0) To c1.GetUpperBound(0)
                    ' With 26-character blocks, each line is 5 + 26 + 4 + 26 + 4 + 26 = 91
                    ' characters.
                    swBuffer.WriteLine("     {0}    {1}    {2}", c1(i), c2(i), c3(i))
                Next
                swBuffer.WriteLine()
                swBuffer.WriteLine()
                swBuffer.WriteLine()
                swBuffer.WriteLine()


            Next
            swBuffer.WriteLine(GeneradorCalendarios.GetTextoPieCalendario())
            swBuffer.Flush()

            Return swBuffer.ToString()
        End Using
    End Function
    Private Shared Function GetTextoPieCalendario() As String
        Dim fmtInteger As IFormatProvider = System.Globalization.CultureInfo.CurrentCulture

        ' UtcNow is read once so all six timestamp fields come from the same instant; separate
        ' reads could straddle a second or day boundary. The "Z" in the output marks the time as
        ' UTC.
        Dim ahora As DateTime = DateTime.UtcNow
        Using swBuffer As New IO.StringWriter(fmtInteger)

            swBuffer.WriteLine("    TordaLio. @ Calendarios V.{0}", GeneradorCalendarios.ProductVersion)
            swBuffer.WriteLine("    mailto:contacto@calendarios.example")
            swBuffer.WriteLine("    Generado: {0,4}/{1,2:00}/{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}Z",
                          ahora.Year,
                          ahora.Month,
                          ahora.Day,
                          ahora.Hour,
                          ahora.Minute,
                          ahora.Second
                          )
            swBuffer.WriteLine("   {0} ", "'/ Eof")

            swBuffer.Flush()
            Return swBuffer.ToString()

        End Using
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Only records that Dispose ran; the generating methods above do not check it.
    ''' </summary>
    Private _disposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property


    ''' <summary>
    ''' Sets the flag once; the branch for managed cleanup is empty, so later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(quienMeLLama As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            If quienMeLLama Then

            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
