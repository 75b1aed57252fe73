Namespace Util.Conversiones

''' <summary>
''' Abreviaturas de tres letras de los meses.
''' </summary>
Public Enum NombreMesAbreviadoE
    Ene = 1
    Feb
    Mar
    Abr
    May
    Jun
    Jul
    Ago
    Sep
    Oct
    Nov
    Dic
End Enum
End Namespace
