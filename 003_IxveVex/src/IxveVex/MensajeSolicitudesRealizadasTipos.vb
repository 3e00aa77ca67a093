''' <summary>
''' Header codes of the supplier-switch report: TipoMercado E is electricity and TipoAgente C is
''' a retailer. They are written as their names.
''' </summary>
Public Enum MensajeSolicitudesRealizadasCabeceraTipoMercado
    E
End Enum

Public Enum MensajeSolicitudesRealizadasCabeceraTipoAgente
    C
End Enum
