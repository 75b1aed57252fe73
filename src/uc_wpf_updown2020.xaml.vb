Imports System.Windows

''' <summary>
''' Qué guarda el control UC_Wpf_UpDown2020.
''' </summary>
Public Enum CampoNumeradoE
    Años_valorEntero
End Enum

''' <summary>
''' Lógica de interacción para UC_Wpf_UpDown2020.xaml: un año entero con botones para subirlo y
''' bajarlo de uno en uno.
''' </summary>
Partial Public Class UC_Wpf_UpDown2020
    Private Const AÑO_MINIMO As Integer = 1900
    Private Const AÑO_MAXIMO As Integer = 2200

    Private campoValor As Integer

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Public Property ZCampoNumerado As CampoNumeradoE

    Public Property UserControlToolTip As String
        Get
            Return CStr(ToolTip)
        End Get
        Set(value As String)
            ToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' The value follows the text as it is typed; text that is not a year from 1900 to 2200 leaves
    ''' it as it was.
    ''' </summary>
    Public Property ZValue As Integer
        Get
            Return campoValor
        End Get
        Set(value As Integer)
            campoValor = value
            TextBoxValor.Text = value.ToString()
        End Set
    End Property

    Private Sub TextBoxValor_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TextBoxValor.TextChanged
        Dim valorTecleado As Integer
        If Integer.TryParse(TextBoxValor.Text, valorTecleado) AndAlso EsAñoValido(valorTecleado) Then
            campoValor = valorTecleado
        End If
    End Sub

    Private Sub ButtonSubir_Click(sender As Object, e As RoutedEventArgs) Handles ButtonSubir.Click
        If EsAñoValido(ZValue + 1) Then ZValue += 1
    End Sub

    Private Sub ButtonBajar_Click(sender As Object, e As RoutedEventArgs) Handles ButtonBajar.Click
        If EsAñoValido(ZValue - 1) Then ZValue -= 1
    End Sub

    Private Shared Function EsAñoValido(valor As Integer) As Boolean
        Return valor >= AÑO_MINIMO AndAlso valor <= AÑO_MAXIMO
    End Function
End Class
