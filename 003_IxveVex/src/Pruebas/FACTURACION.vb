Namespace Pruebas
    ''' <summary>
    ''' Record serialised by frmCNMC. No Order attributes are set, so XmlSerializer writes the
    ''' elements in declaration order. Moving a property changes the layout the schema checks. Every
    ''' numeric field is Decimal, so each source value must convert to it.
    ''' </summary>
    Public Class FACTURACION
        ' DIFR_CODIGO_EMPRESA
        ' Código del comercializador que factura la Empresa Distribuidora destinataria 
        ' del fichero.
        ' Un ejemplo de código a rellenar en el sistema es el del 4 dígitos de la página
        ' del ME http://www.minetur.gob.es/energia/es-ES/Participacion/Paginas/CodigosEmpresas.aspx
        ' En caso de ser titular el propio comercializador el código a rellenar será el suyo.
        Public Property DIFR_CODIGO_EMPRESA As Decimal

        ' DIFR_AÑO_FACTURACION
        ' Número de cuatro dígitos a rellenar con el año de facturación.
        Public Property DIFR_AÑO_FACTURACION As Decimal

        ' DIFR_MES_FACTURACION
        ' Número de dos dígitos a rellenar con el mes a facturar.
        Public Property DIFR_MES_FACTURACION As Decimal

        ' DIFR_CODIGO_TARIFA
        ' Ver documento adjunto de códigos(no necesario para este desarrollo)
        Public Property DIFR_CODIGO_TARIFA As Decimal

        ' DIFR_CODIGO_IDENTIFICADOR
        ' Código del punto de suministro del titular del fraude. A rellenar sin separadores 
        ' (puntos, guiones, etc.)
        Public Property DIFR_CODIGO_IDENTIFICADOR As String

        ' DIFR_TIPO_IDENTIFICADOR
        ' Número a rellenar con el código de TIPIC que corresponda por el sistema (4 es para 
        ' CUPS y 5 para el CIPS)
        Public Property DIFR_TIPO_IDENTIFICADOR As Decimal

        ' DIFR_POTENCIA_CONTRATADA_PH1
        ' Potencia contratada para cada periodo horario
        ' La potencia contratada se rellena, por periodos horarios, con la potencia que tenga 
        ' contratada el titular de la instalación (o sea, la potencia que tenga contratada en 
        ' la tarifa que, con carácter general, el titular del punto de suministro tenga 
        ' contratada con su comercializador).
        Public Property DIFR_POTENCIA_CONTRATADA_PH1 As Decimal

        ''' <summary>
        ''' Periods 2 to 6 are filled from Pot2 to Pot6, each through RoundSys with 3, like period
        ''' 1.
        ''' </summary>
        Public Property DIFR_POTENCIA_CONTRATADA_PH2 As Decimal

        Public Property DIFR_POTENCIA_CONTRATADA_PH3 As Decimal

        Public Property DIFR_POTENCIA_CONTRATADA_PH4 As Decimal

        Public Property DIFR_POTENCIA_CONTRATADA_PH5 As Decimal

        Public Property DIFR_POTENCIA_CONTRATADA_PH6 As Decimal

        ' DIFR_POTENCIA_A_FACTURAR_PH1
        ' Potencia a facturar para cada periodo horario
        Public Property DIFR_POTENCIA_A_FACTURAR_PH1 As Decimal

        ''' <summary>
        ''' Only three billed-power periods exist, against six contracted ones. They are filled from
        ''' PotFactP2 and PotFactP3.
        ''' </summary>
        Public Property DIFR_POTENCIA_A_FACTURAR_PH2 As Decimal

        Public Property DIFR_POTENCIA_A_FACTURAR_PH3 As Decimal

        '-- DIFR_ENERGIA_PH1
        ' Energía a facturar en cada periodo horario
        ' La energía a facturar se rellena, por periodos horarios, con la energía en kWh que finalmente 
        ' facture el comercializador.
        Public Property DIFR_ENERGIA_PH1 As Decimal

        ''' <summary>
        ''' Periods 2 to 6 come from EnergiaP2 to EnergiaP6 without rounding.
        ''' </summary>
        Public Property DIFR_ENERGIA_PH2 As Decimal

        Public Property DIFR_ENERGIA_PH3 As Decimal

        Public Property DIFR_ENERGIA_PH4 As Decimal

        Public Property DIFR_ENERGIA_PH5 As Decimal

        ''' <summary>
        ''' DIFR_ENERGIA_FACTURADA is read from its own column. The sum of the six periods described
        ''' below is not computed or checked in the code shown.
        ''' </summary>
        Public Property DIFR_ENERGIA_PH6 As Decimal

        ' DIFR_ENERGIA_FACTURADA
        ' A rellenar por la suma de los seis periodos horarios.
        ' Si la energía real fuese mayor que la energía facturada (figura 32) se expresaría el valor nuevo usado 
        ' para el cálculo del fraude (importes indicados en la figura 34).
        Public Property DIFR_ENERGIA_FACTURADA As Decimal

        ' DIFR_FACT_POTENCIA
        ' Total del término de potencia a facturar
        ' Suma de la potencia facturada a la instalación titular del fraude.
        Public Property DIFR_FACT_POTENCIA As Decimal

        ' DIFR_FACT_ENERGIA
        '-- Total del término de energía a facturar
        '-- Suma de la energía facturada a la instalación titular del fraude.
        Public Property DIFR_FACT_ENERGIA As Decimal

        ' DIFR_FACT_ENERGIA_REACTIVA
        ' Importe facturado a la instalación titular del fraude por el exceso de energía reactiva.
        Public Property DIFR_FACT_ENERGIA_REACTIVA As Decimal

        ' DIFR_FACT_EXCESOS_POTENCIA
        '-- Importe facturado a la instalación titular del fraude por el exceso de potencia
        '-- (suma del importe en todos los períodos)
        Public Property DIFR_FACT_EXCESOS_POTENCIA As Decimal

        ' DIFR_TOTAL_FACTURACION
        ' Importe de la facturación total a la instalación titular del fraude 
        ' (suma total de importes de la instalación).
        Public Property DIFR_TOTAL_FACTURACION As Decimal

    End Class
End Namespace
