Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Windows.Markup


''' <summary>
''' Prints the yearly text calendar as a single fixed page sized to the printer's printable area.
''' </summary>
Public Class ImpresionCalendarioAnualFixedDocument
    Implements IDisposable

    Public Sub New()

    End Sub
    Public Sub ImprimeComoFixedDocument(paramAño As Integer)


        ' Nothing is printed unless the user confirms the dialog.
        Dim dialog As New Controls.PrintDialog
        ' Display the dialog. This returns true if the user presses the Print button.
        If dialog.ShowDialog <> True Then Exit Sub

        ' Crear un nuevo documento fijo.
        Dim fixedDoc As New FixedDocument()
        fixedDoc.DocumentPaginator.PageSize = New Size(dialog.PrintableAreaWidth, dialog.PrintableAreaHeight)

        ' Obtener el calendario como texto.
        Dim textoCalendario As String
        Dim generadorCalendario As New GeneradorCalendarios
        textoCalendario = generadorCalendario.GetCalendario(paramAño)

        ' Crear una nueva página fija e incluir el control TextBlock en su interior.
        Dim fixedPage1 As New FixedPage()

        fixedPage1.Width = fixedDoc.DocumentPaginator.PageSize.Width
        fixedPage1.Height = fixedDoc.DocumentPaginator.PageSize.Height



        ' WPF units are 1/96 inch, so 38 is roughly 0.4 inch on every side.
        Dim margin As Integer = 38


        ' Crear el control de texto.
        Dim textBlock1 As New TextBlock()

        With textBlock1
            .Text = textoCalendario
            .FontSize = 12
            ' A monospaced font is required because the calendar aligns its columns with spaces.
            ' Text longer than the page is not carried onto a second page.
            .FontFamily = New FontFamily("Courier New")
            .Margin = New Thickness(margin)
        End With

        fixedPage1.Children.Add(textBlock1)


        ' Crear una nueva página de contenido para la página1.
        Dim pageContent1 As New PageContent()
        ' PageContent receives its page through IAddChild.
        CType(pageContent1, IAddChild).AddChild(fixedPage1)

        ' Agregar la página de contenido a la colección de páginas del FixedDocument.
        fixedDoc.Pages.Add(pageContent1)

        Dim descripcionImpresion As String
        descripcionImpresion = String.Format("Calendario del año [{0}] ", paramAño)
        dialog.PrintDocument(fixedDoc.DocumentPaginator, descripcionImpresion)


    End Sub

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then

            End If


        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
