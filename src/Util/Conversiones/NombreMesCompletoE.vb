Namespace Util.Conversiones

''' <summary>
''' Nombres completos de los meses, escritos como los lee NumeroMesToNombreMesConverter.ConvertBack.
''' </summary>
Public Enum NombreMesCompletoE
    ' Enum.GetNames lista por valor: None va tras Diciembre, y el primer elemento del combo es Enero.
    None = 13
    Enero = 1
    Febrero
    Marzo
    Abril
    Mayo
    Junio
    Julio
    Agosto
    Septiembre
    Octubre
    Noviembre
    Diciembre
End Enum
End Namespace
