' Prints a twelve-page calendar for one year, one month per page. It first shows the print dialog.
' Once the user confirms, the printer's printable area becomes the page size of a new
' FixedDocument. For each month, GeneradorCalendarios supplies the calendar text, which is placed
' in a monospaced TextBlock on its own FixedPage. All twelve pages then go to the printer as a
' single job. January is built before the loop and months 2 to 12 inside it, with identical
' layout; the Dispose members only record that disposal happened.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Windows.Media
Imports Wpf_UC_Libreria_2020

Public Class ImpresionAgendaDoceMesesFixedDocument
    Implements IDisposable

    Public Sub New()

    End Sub

    Public Sub ImprimeComoFixedDocument(ByVal paramAño As Integer)
        ' Crea un objeto PrintDialog
        Dim objPrintDialog As PrintDialog

        objPrintDialog = New PrintDialog

        ' Muestra el cuadro de diálogo de impresión y obtiene el documento a imprimir
        Dim objFixedDocument As FixedDocument = Nothing
        ' Cancelling the dialog leaves the method before anything is generated or printed.
        If objPrintDialog.ShowDialog() = False Then Exit Sub

        objFixedDocument = New FixedDocument
        ' The page size must be set before the pages are built, because each FixedPage copies its
        ' width and height from it.
        objFixedDocument.DocumentPaginator.PageSize = New Size(objPrintDialog.PrintableAreaWidth,
                                                                      objPrintDialog.PrintableAreaHeight)
        Dim objGeneradorCalendarios As GeneradorCalendarios

        objGeneradorCalendarios = New GeneradorCalendarios()

        Dim StrArrayCalendarioDelMesOriginal1 As String

        StrArrayCalendarioDelMesOriginal1 = objGeneradorCalendarios.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(paramAño, 1)


        Dim FixedPageMesOriginal1 As New FixedPage

        FixedPageMesOriginal1.Width = objFixedDocument.DocumentPaginator.PageSize.Width
        FixedPageMesOriginal1.Height = objFixedDocument.DocumentPaginator.PageSize.Height

        Dim MargenDerechoIzquierdo As Integer

        ' A uniform Thickness applies this to all four sides: 38 device-independent units, about
        ' 0.4 inch at 96 per inch.
        MargenDerechoIzquierdo = 38

        Dim tb1MesOriginal1 As New TextBlock
        With tb1MesOriginal1
            .Text = StrArrayCalendarioDelMesOriginal1
            .FontSize = 12
            ' A fixed-width font keeps every character the same width, so text laid out in columns
            ' stays aligned.
            .FontFamily = New System.Windows.Media.FontFamily("Courier New")
            .Margin = New Thickness(MargenDerechoIzquierdo)
        End With

        FixedPageMesOriginal1.Children.Add(tb1MesOriginal1)

        Dim pageContent1 As New PageContent
        ' FixedPage content reaches the document only wrapped in a PageContent, and the wrapper
        ' takes its child through IAddChild.
        DirectCast(pageContent1, IAddChild).AddChild(FixedPageMesOriginal1)

        objFixedDocument.Pages.Add(pageContent1)

        '' CREAMOS EL RESTO DE MESES
        For i As Integer = 2 To 12 Step 1
            Dim StrArrayCalendarioDelMes As String

            StrArrayCalendarioDelMes = objGeneradorCalendarios.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(paramAño,
                                                                               i)


            Dim FixedPageMes As New FixedPage

            FixedPageMes.Width = objFixedDocument.DocumentPaginator.PageSize.Width
            FixedPageMes.Height = objFixedDocument.DocumentPaginator.PageSize.Height


            Dim tb1Mes As New TextBlock
            With tb1Mes
                .Text = StrArrayCalendarioDelMes
                .FontSize = 12
                .FontFamily = New System.Windows.Media.FontFamily("Courier New")
                ' Reuses the margin set before the loop, so every month page matches January's
                ' layout.
                .Margin = New Thickness(MargenDerechoIzquierdo)
            End With

            FixedPageMes.Children.Add(tb1Mes)

            Dim pageContent As New PageContent
            DirectCast(pageContent, IAddChild).AddChild(FixedPageMes)

            objFixedDocument.Pages.Add(pageContent)

        Next
        '' FIN DE CREAR RESTO DE MESES

        Dim strDescripcionPrint As String = ""

        strDescripcionPrint = "Calendario Mensual."

        ' The whole paginator is sent as one job, and the description is the name it shows under
        ' in the print queue.
        objPrintDialog.PrintDocument(objFixedDocument.DocumentPaginator, strDescripcionPrint)


        Exit Sub

    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Becomes True on the first Dispose call and never resets.
    ''' </summary>
    Private campoDisposedValue As Boolean 'Para detectar llamadas redundantes. Agregar a los IDisposable.

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag is set before anything else, so a second Dispose call does nothing.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then
            End If

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, since disposal has already
        ' run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
