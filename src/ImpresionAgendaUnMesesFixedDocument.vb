' Prints the calendar of a single month of a given year as a one-page fixed document, following
' the same steps as the twelve-month printer. After the user confirms the print dialog, the
' printable area sets the page size. The month's text from GeneradorCalendarios goes into a
' Courier New TextBlock with a 38-unit margin on one FixedPage. The job is named with the year and
' month.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Windows.Media
Imports Wpf_UC_Libreria_2020

Public Class ImpresionAgendaUnMesesFixedDocument
    Implements IDisposable

    Public Sub New()

    End Sub

    Public Sub ImprimeComoFixedDocument(ByVal paramAño As Integer, ByVal paramMes As Integer)
        ' Crea un objeto PrintDialog
        Dim objPrintDialog As PrintDialog

        objPrintDialog = New PrintDialog

        ' Muestra el cuadro de diálogo de impresión y obtiene el documento a imprimir
        Dim objFixedDocument As FixedDocument = Nothing
        ' Returns without printing when the user cancels the dialog.
        If objPrintDialog.ShowDialog() = False Then Exit Sub

        objFixedDocument = New FixedDocument
        ' Set before creating the page, whose size is copied from here.
        objFixedDocument.DocumentPaginator.PageSize = New Size(objPrintDialog.PrintableAreaWidth,
                                                                      objPrintDialog.PrintableAreaHeight)
        Dim objGeneradorCalendarios As GeneradorCalendarios

        objGeneradorCalendarios = New GeneradorCalendarios()

        Dim StrArrayCalendarioDelMesOriginal1 As String

        ' The month number is passed through unchanged, so its range is whatever
        ' GeneradorCalendarios accepts.
        StrArrayCalendarioDelMesOriginal1 = objGeneradorCalendarios.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(paramAño, paramMes)


        Dim FixedPageMesOriginal1 As New FixedPage

        FixedPageMesOriginal1.Width = objFixedDocument.DocumentPaginator.PageSize.Width
        FixedPageMesOriginal1.Height = objFixedDocument.DocumentPaginator.PageSize.Height

        Dim MargenDerechoIzquierdo As Integer

        MargenDerechoIzquierdo = 38

        Dim tb1MesOriginal1 As New TextBlock
        With tb1MesOriginal1
            .Text = StrArrayCalendarioDelMesOriginal1
            .FontSize = 12
            .FontFamily = New System.Windows.Media.FontFamily("Courier New")
            .Margin = New Thickness(MargenDerechoIzquierdo)
        End With

        FixedPageMesOriginal1.Children.Add(tb1MesOriginal1)

        Dim pageContent1 As New PageContent
        ' The FixedPage must sit inside a PageContent before the document's Pages collection will
        ' accept it.
        DirectCast(pageContent1, IAddChild).AddChild(FixedPageMesOriginal1)

        objFixedDocument.Pages.Add(pageContent1)

        Dim strDescripcionPrint As String = ""
        ' For year 2024 and month 3 this gives "Calendario de un mes. Año [2024] Mes [3].", which
        ' names the job in the print queue.
        strDescripcionPrint = String.Format("Calendario de un mes. Año [{0}] Mes [{1}].", paramAño,
                                            paramMes)

        objPrintDialog.PrintDocument(objFixedDocument.DocumentPaginator, strDescripcionPrint)


        Exit Sub

    End Sub

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean 'Para detectar llamadas redundantes. Agregar a los IDisposable.

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            ' Marking disposal first makes repeated Dispose calls have no effect.
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then
            End If

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Skips finalization because disposal has already been done.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
