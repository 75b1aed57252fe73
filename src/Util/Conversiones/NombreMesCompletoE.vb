Namespace Util.Conversiones

''' <summary>
''' Nombres completos de los meses, escritos como los lee NumeroMesToNombreMesConverter.ConvertBack.
''' </summary>
Public Enum NombreMesCompletoE
    None
    Enero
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
