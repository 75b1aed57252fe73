Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test and disposes it afterwards. That gives each test its
''' own saved culture to restore.
''' </summary>
Public Class GeneradorCalendariosTests
    Implements IDisposable

    ''' <summary>
    ''' Captured when the instance is constructed, before any test body calls UsarCultura.
    ''' </summary>
    Private ReadOnly culturaOriginal As CultureInfo = Thread.CurrentThread.CurrentCulture

    ''' <summary>
    ''' Week numbers follow the current culture, so each test sets the week rule and first day.
    ''' </summary>
    Private Shared Sub UsarCultura(regla As CalendarWeekRule, primerDia As DayOfWeek)
        ' InvariantCulture is read-only, so Clone gives a writable copy whose DateTimeFormat can
        ' be changed.
        Dim cultura As CultureInfo = CType(CultureInfo.InvariantCulture.Clone(), CultureInfo)
        cultura.DateTimeFormat.CalendarWeekRule = regla
        cultura.DateTimeFormat.FirstDayOfWeek = primerDia
        Thread.CurrentThread.CurrentCulture = cultura
    End Sub

    Private Shared Function Mes(año As Integer, numeroMes As Integer) As String(,)
        Using generador As New GeneradorCalendarios
            Return generador.GeneraCalendarioMensualAsArray(año, numeroMes)
        End Using
    End Function

    ''' <summary>
    ''' Joins columns 0 to 7 of row f with bars. Column 0 is the week number and empty cells show as
    ''' nothing between bars, so "30|||||||01" is week 30 with only the last column filled.
    ''' </summary>
    Private Shared Function Fila(calendario As String(,), f As Integer) As String
        Dim celdas(7) As String
        For c As Integer = 0 To 7
            celdas(c) = calendario(f, c)
        Next
        Return String.Join("|", celdas)
    End Function

    <Fact>
    Public Sub MesQueEmpiezaEnDomingo_PoneEl01EnLaColumna7_YOcupaSeisFilas()
        UsarCultura(CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        Dim agosto2021 As String(,) = Mes(2021, 8)

        ' Six rows by eight columns: a week number plus seven days.
        Assert.Equal(New Integer() {6, 8}, {agosto2021.GetLength(0), agosto2021.GetLength(1)})
        ' With Monday as first day, Sunday 1 August 2021 falls in column 7. The 30th and 31st then
        ' spill into a sixth row.
        Assert.Equal("30|||||||01", Fila(agosto2021, 0))
        Assert.Equal("31|02|03|04|05|06|07|08", Fila(agosto2021, 1))
        Assert.Equal("32|09|10|11|12|13|14|15", Fila(agosto2021, 2))
        Assert.Equal("33|16|17|18|19|20|21|22", Fila(agosto2021, 3))
        Assert.Equal("34|23|24|25|26|27|28|29", Fila(agosto2021, 4))
        Assert.Equal("35|30|31|||||", Fila(agosto2021, 5))
    End Sub

    <Fact>
    Public Sub MesQueEmpiezaEnLunes_LasFilasTrasElUltimoDiaQuedanVaciasYSinNumero()
        UsarCultura(CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        Dim febrero2021 As String(,) = Mes(2021, 2)

        Assert.Equal("05|01|02|03|04|05|06|07", Fila(febrero2021, 0))
        Assert.Equal("08|22|23|24|25|26|27|28", Fila(febrero2021, 3))
        ' February 2021 starts on a Monday and has 28 days, so it fills exactly four rows. Rows 4
        ' and 5 stay blank, including the week-number column.
        Assert.Equal("|||||||", Fila(febrero2021, 4))
        Assert.Equal("|||||||", Fila(febrero2021, 5))
    End Sub

    <Fact>
    Public Sub NumerosDeSemana_SiguenLaReglaYElPrimerDiaDeLaCultura()
        ' 1 January 2021 is a Friday: the last week of 2020 under the four-day rule, week 1 under
        ' the first-day rule, where the Sunday the 3rd then starts week 2.
        UsarCultura(CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        Dim enero As String(,) = Mes(2021, 1)
        Assert.Equal("53|||||01|02|03", Fila(enero, 0))
        ' Monday 4 January starts week 1 under the four-day rule, and the row for 25 to 31 January
        ' is week 4.
        Assert.Equal("01", enero(1, 0))
        Assert.Equal("04", enero(4, 0))

        UsarCultura(CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
        enero = Mes(2021, 1)
        Assert.Equal("01", enero(0, 0))
        Assert.Equal("02", enero(1, 0))
    End Sub

    <Fact>
    Public Sub AñoOMesFueraDeRango_LanzaArgumentOutOfRange()
        ' Years 0 and 10000 and months 0 and 13 are all out of range. Each exception's ParamName
        ' names the argument at fault.
        Assert.Equal("año", Assert.Throws(Of ArgumentOutOfRangeException)(Function() Mes(0, 1)).ParamName)
        Assert.Equal("año", Assert.Throws(Of ArgumentOutOfRangeException)(Function() Mes(10000, 1)).ParamName)
        Assert.Equal("numeroMes", Assert.Throws(Of ArgumentOutOfRangeException)(Function() Mes(2021, 0)).ParamName)
        Assert.Equal("numeroMes", Assert.Throws(Of ArgumentOutOfRangeException)(Function() Mes(2021, 13)).ParamName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after every test, so a culture set by UsarCultura never carries over to the next
        ' test on this thread.
        Thread.CurrentThread.CurrentCulture = culturaOriginal
    End Sub
End Class
