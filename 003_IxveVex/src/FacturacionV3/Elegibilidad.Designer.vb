Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization

Namespace FacturacionV3

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class MedidaFactModeloAparato
        
        Private tipoAparatoField As TipoAparato
        
        Private marcaAparatoField As String
        
        Private numeroSerieField As String
        
        Private tipoDHEdMField As TipoDHEdM
        
        Private integradorField() As MedidaFactModeloAparatoIntegrador
        
        Public Property TipoAparato() As TipoAparato
            Get
                Return Me.tipoAparatoField
            End Get
            Set
                Me.tipoAparatoField = value
            End Set
        End Property
        
        Public Property MarcaAparato() As String
            Get
                Return Me.marcaAparatoField
            End Get
            Set
                Me.marcaAparatoField = value
            End Set
        End Property
        
        Public Property NumeroSerie() As String
            Get
                Return Me.numeroSerieField
            End Get
            Set
                Me.numeroSerieField = value
            End Set
        End Property
        
        Public Property TipoDHEdM() As TipoDHEdM
            Get
                Return Me.tipoDHEdMField
            End Get
            Set
                Me.tipoDHEdMField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Integrador")>  _
        Public Property Integrador() As MedidaFactModeloAparatoIntegrador()
            Get
                Return Me.integradorField
            End Get
            Set
                Me.integradorField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class MedidaFactModeloAparatoIntegrador
        
        Private magnitudField As MagnitudMedida
        
        Private codigoPeriodoField As TipoCodigoPeriodoDH
        
        Private constanteMultiplicadoraField As Decimal
        
        Private numeroRuedasEnterasField As String
        
        Private numeroRuedasDecimalesField As String
        
        Private consumoCalculadoField As Decimal
        
        Private lecturaDesdeField As TipoLimiteIntervaloLectura
        
        Private lecturaHastaField As TipoLimiteIntervaloLectura
        
        Private ajusteField As MedidaFactModeloAparatoIntegradorAjuste
        
        Private anomaliaField As MedidaFactModeloAparatoIntegradorAnomalia
        
        Private fechaHoraMaximetroField As Date
        
        Private fechaHoraMaximetroFieldSpecified As Boolean
        
        Public Property Magnitud() As MagnitudMedida
            Get
                Return Me.magnitudField
            End Get
            Set
                Me.magnitudField = value
            End Set
        End Property
        
        Public Property CodigoPeriodo() As TipoCodigoPeriodoDH
            Get
                Return Me.codigoPeriodoField
            End Get
            Set
                Me.codigoPeriodoField = value
            End Set
        End Property
        
        Public Property ConstanteMultiplicadora() As Decimal
            Get
                Return Me.constanteMultiplicadoraField
            End Get
            Set
                Me.constanteMultiplicadoraField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property NumeroRuedasEnteras() As String
            Get
                Return Me.numeroRuedasEnterasField
            End Get
            Set
                Me.numeroRuedasEnterasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property NumeroRuedasDecimales() As String
            Get
                Return Me.numeroRuedasDecimalesField
            End Get
            Set
                Me.numeroRuedasDecimalesField = value
            End Set
        End Property
        
        Public Property ConsumoCalculado() As Decimal
            Get
                Return Me.consumoCalculadoField
            End Get
            Set
                Me.consumoCalculadoField = value
            End Set
        End Property
        
        Public Property LecturaDesde() As TipoLimiteIntervaloLectura
            Get
                Return Me.lecturaDesdeField
            End Get
            Set
                Me.lecturaDesdeField = value
            End Set
        End Property
        
        Public Property LecturaHasta() As TipoLimiteIntervaloLectura
            Get
                Return Me.lecturaHastaField
            End Get
            Set
                Me.lecturaHastaField = value
            End Set
        End Property
        
        Public Property Ajuste() As MedidaFactModeloAparatoIntegradorAjuste
            Get
                Return Me.ajusteField
            End Get
            Set
                Me.ajusteField = value
            End Set
        End Property
        
        Public Property Anomalia() As MedidaFactModeloAparatoIntegradorAnomalia
            Get
                Return Me.anomaliaField
            End Get
            Set
                Me.anomaliaField = value
            End Set
        End Property
        
        Public Property FechaHoraMaximetro() As Date
            Get
                Return Me.fechaHoraMaximetroField
            End Get
            Set
                Me.fechaHoraMaximetroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FechaHoraMaximetroSpecified() As Boolean
            Get
                Return Me.fechaHoraMaximetroFieldSpecified
            End Get
            Set
                Me.fechaHoraMaximetroFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class ConceptoRepercutibleFact
        
        Private conceptoRepercutibleField As ConceptoRepercutible
        
        Private tipoImpositivoConceptoRepercutibleField As TipoImpositivo
        
        Private itemsField() As Date
        
        Private itemsElementNameField() As ItemsChoiceType
        
        Private unidadesConceptoRepercutibleField As Decimal
        
        Private precioUnidadConceptoRepercutibleField As Decimal
        
        Private importeTotalConceptoRepercutibleField As Decimal
        
        Private comentariosField As String

        Public Property ConceptoRepercutible() As ConceptoRepercutible
            Get
                Return Me.conceptoRepercutibleField
            End Get
            Set
                Me.conceptoRepercutibleField = value
            End Set
        End Property
        
        Public Property TipoImpositivoConceptoRepercutible() As TipoImpositivo
            Get
                Return Me.tipoImpositivoConceptoRepercutibleField
            End Get
            Set
                Me.tipoImpositivoConceptoRepercutibleField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("FechaDesde", GetType(Date), DataType:="date"),  _
         System.Xml.Serialization.XmlElementAttribute("FechaHasta", GetType(Date), DataType:="date"),  _
         System.Xml.Serialization.XmlElementAttribute("FechaOperacion", GetType(Date), DataType:="date"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As Date()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType()
            Get
                Return Me.itemsElementNameField
            End Get
            Set
                Me.itemsElementNameField = value
            End Set
        End Property
        
        Public Property UnidadesConceptoRepercutible() As Decimal
            Get
                Return Me.unidadesConceptoRepercutibleField
            End Get
            Set
                Me.unidadesConceptoRepercutibleField = value
            End Set
        End Property
        
        Public Property PrecioUnidadConceptoRepercutible() As Decimal
            Get
                Return Me.precioUnidadConceptoRepercutibleField
            End Get
            Set
                Me.precioUnidadConceptoRepercutibleField = value
            End Set
        End Property
        
        Public Property ImporteTotalConceptoRepercutible() As Decimal
            Get
                Return Me.importeTotalConceptoRepercutibleField
            End Get
            Set
                Me.importeTotalConceptoRepercutibleField = value
            End Set
        End Property
        
        Public Property Comentarios() As String
            Get
                Return Me.comentariosField
            End Get
            Set
                Me.comentariosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class TipoDatosGeneralesOtraFactura
        
        Private codigoFiscalFacturaField As String
        
        Private tipoFacturaField As TipoFactura
        
        Private motivoFacturacionField As MotivoFacturacion
        
        Private codigoFacturaRectificadaAnuladaField As String
        
        Private fechaFacturaField As Date
        
        Private identificadorEmisoraField As String
        
        Private comentariosField As String
        
        Private importeTotalFacturaField As Decimal
        
        Private saldoFacturaField As Decimal
        
        Private saldoFacturaFieldSpecified As Boolean
        
        Private tipoMonedaField As TipoMoneda
        
        Public Property CodigoFiscalFactura() As String
            Get
                Return Me.codigoFiscalFacturaField
            End Get
            Set
                Me.codigoFiscalFacturaField = value
            End Set
        End Property
        
        Public Property TipoFactura() As TipoFactura
            Get
                Return Me.tipoFacturaField
            End Get
            Set
                Me.tipoFacturaField = value
            End Set
        End Property
        
        Public Property MotivoFacturacion() As MotivoFacturacion
            Get
                Return Me.motivoFacturacionField
            End Get
            Set
                Me.motivoFacturacionField = value
            End Set
        End Property
        
        Public Property CodigoFacturaRectificadaAnulada() As String
            Get
                Return Me.codigoFacturaRectificadaAnuladaField
            End Get
            Set
                Me.codigoFacturaRectificadaAnuladaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaFactura() As Date
            Get
                Return Me.fechaFacturaField
            End Get
            Set
                Me.fechaFacturaField = value
            End Set
        End Property
        
        Public Property IdentificadorEmisora() As String
            Get
                Return Me.identificadorEmisoraField
            End Get
            Set
                Me.identificadorEmisoraField = value
            End Set
        End Property
        
        Public Property Comentarios() As String
            Get
                Return Me.comentariosField
            End Get
            Set
                Me.comentariosField = value
            End Set
        End Property
        
        Public Property ImporteTotalFactura() As Decimal
            Get
                Return Me.importeTotalFacturaField
            End Get
            Set
                Me.importeTotalFacturaField = value
            End Set
        End Property
        
        Public Property SaldoFactura() As Decimal
            Get
                Return Me.saldoFacturaField
            End Get
            Set
                Me.saldoFacturaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SaldoFacturaSpecified() As Boolean
            Get
                Return Me.saldoFacturaFieldSpecified
            End Get
            Set
                Me.saldoFacturaFieldSpecified = value
            End Set
        End Property
        
        Public Property TipoMoneda() As TipoMoneda
            Get
                Return Me.tipoMonedaField
            End Get
            Set
                Me.tipoMonedaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class Cabecera
        
        Private codigoREEEmpresaEmisoraField As String
        
        Private codigoREEEmpresaDestinoField As String
        
        Private codigoDelProcesoField As CodigoDelProceso
        
        Private codigoDePasoField As CodigoDePaso
        
        Private codigoDeSolicitudField As String
        
        Private secuencialDeSolicitudField As String
        
        Private fechaSolicitudField As Date
        
        Private cUPSField As String
        
        Public Property CodigoREEEmpresaEmisora() As String
            Get
                Return Me.codigoREEEmpresaEmisoraField
            End Get
            Set
                Me.codigoREEEmpresaEmisoraField = value
            End Set
        End Property
        
        Public Property CodigoREEEmpresaDestino() As String
            Get
                Return Me.codigoREEEmpresaDestinoField
            End Get
            Set
                Me.codigoREEEmpresaDestinoField = value
            End Set
        End Property
        
        Public Property CodigoDelProceso() As CodigoDelProceso
            Get
                Return Me.codigoDelProcesoField
            End Get
            Set
                Me.codigoDelProcesoField = value
            End Set
        End Property
        
        Public Property CodigoDePaso() As CodigoDePaso
            Get
                Return Me.codigoDePasoField
            End Get
            Set
                Me.codigoDePasoField = value
            End Set
        End Property
        
        Public Property CodigoDeSolicitud() As String
            Get
                Return Me.codigoDeSolicitudField
            End Get
            Set
                Me.codigoDeSolicitudField = value
            End Set
        End Property
        
        Public Property SecuencialDeSolicitud() As String
            Get
                Return Me.secuencialDeSolicitudField
            End Get
            Set
                Me.secuencialDeSolicitudField = value
            End Set
        End Property
        
        Public Property FechaSolicitud() As Date
            Get
                Return Me.fechaSolicitudField
            End Get
            Set
                Me.fechaSolicitudField = value
            End Set
        End Property
        
        Public Property CUPS() As String
            Get
                Return Me.cUPSField
            End Get
            Set
                Me.cUPSField = value
            End Set
        End Property
    End Class
End Namespace

Namespace FacturacionTD
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class FacturasFacturaATRInformacionAlConsumidor
        
        Private fechaInicioAnioMovilField As Date
        
        Private fechaInicioAnioMovilFieldSpecified As Boolean
        
        Private periodoField() As FacturasFacturaATRInformacionAlConsumidorPeriodo
        
        Private valorEnergiaMediaCPField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaInicioAnioMovil() As Date
            Get
                Return Me.fechaInicioAnioMovilField
            End Get
            Set
                Me.fechaInicioAnioMovilField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FechaInicioAnioMovilSpecified() As Boolean
            Get
                Return Me.fechaInicioAnioMovilFieldSpecified
            End Get
            Set
                Me.fechaInicioAnioMovilFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
        Public Property Periodo() As FacturasFacturaATRInformacionAlConsumidorPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
        
        Public Property ValorEnergiaMediaCP() As Decimal
            Get
                Return Me.valorEnergiaMediaCPField
            End Get
            Set
                Me.valorEnergiaMediaCPField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class FacturasOtrasFacturas
        
        Private datosGeneralesOtrasFacturasField As FacturasOtrasFacturasDatosGeneralesOtrasFacturas
        
        Private conceptoRepercutibleField() As ConceptoRepercutibleFact
        
        Private iVAField As TipoIVAIGIC
        
        Private iVAReducidoField As TipoIVAIGIC
        
        Public Property DatosGeneralesOtrasFacturas() As FacturasOtrasFacturasDatosGeneralesOtrasFacturas
            Get
                Return Me.datosGeneralesOtrasFacturasField
            End Get
            Set
                Me.datosGeneralesOtrasFacturasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("ConceptoRepercutible")>  _
        Public Property ConceptoRepercutible() As ConceptoRepercutibleFact()
            Get
                Return Me.conceptoRepercutibleField
            End Get
            Set
                Me.conceptoRepercutibleField = value
            End Set
        End Property
        
        Public Property IVA() As TipoIVAIGIC
            Get
                Return Me.iVAField
            End Get
            Set
                Me.iVAField = value
            End Set
        End Property
        
        Public Property IVAReducido() As TipoIVAIGIC
            Get
                Return Me.iVAReducidoField
            End Get
            Set
                Me.iVAReducidoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class FacturasOtrasFacturasDatosGeneralesOtrasFacturas
        
        Private direccionSuministroField As Direccion
        
        Private clienteField As IdCliente
        
        Private codContratoField As Long
        
        Private datosGeneralesFacturaField As TipoDatosGeneralesOtraFactura
        
        Private fechaBOEField As Date
        
        Private fechaBOEFieldSpecified As Boolean
        
        Public Property DireccionSuministro() As Direccion
            Get
                Return Me.direccionSuministroField
            End Get
            Set
                Me.direccionSuministroField = value
            End Set
        End Property
        
        Public Property Cliente() As IdCliente
            Get
                Return Me.clienteField
            End Get
            Set
                Me.clienteField = value
            End Set
        End Property
        
        Public Property CodContrato() As Long
            Get
                Return Me.codContratoField
            End Get
            Set
                Me.codContratoField = value
            End Set
        End Property
        
        Public Property DatosGeneralesFactura() As TipoDatosGeneralesOtraFactura
            Get
                Return Me.datosGeneralesFacturaField
            End Get
            Set
                Me.datosGeneralesFacturaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaBOE() As Date
            Get
                Return Me.fechaBOEField
            End Get
            Set
                Me.fechaBOEField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FechaBOESpecified() As Boolean
            Get
                Return Me.fechaBOEFieldSpecified
            End Get
            Set
                Me.fechaBOEFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Partial Public Class FacturasRegistroFin
        
        Private importeTotalField As Decimal
        
        Private saldoTotalFacturacionField As Decimal
        
        Private saldoTotalFacturacionFieldSpecified As Boolean
        
        Private totalRecibosField As Decimal
        
        Private tipoMonedaField As TipoMoneda
        
        Private fechaValorField As Date
        
        Private fechaLimitePagoField As Date
        
        Private iBANField As String
        
        Private idRemesaField As String
        
        Public Property ImporteTotal() As Decimal
            Get
                Return Me.importeTotalField
            End Get
            Set
                Me.importeTotalField = value
            End Set
        End Property
        
        Public Property SaldoTotalFacturacion() As Decimal
            Get
                Return Me.saldoTotalFacturacionField
            End Get
            Set
                Me.saldoTotalFacturacionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SaldoTotalFacturacionSpecified() As Boolean
            Get
                Return Me.saldoTotalFacturacionFieldSpecified
            End Get
            Set
                Me.saldoTotalFacturacionFieldSpecified = value
            End Set
        End Property
        
        Public Property TotalRecibos() As Decimal
            Get
                Return Me.totalRecibosField
            End Get
            Set
                Me.totalRecibosField = value
            End Set
        End Property
        
        Public Property TipoMoneda() As TipoMoneda
            Get
                Return Me.tipoMonedaField
            End Get
            Set
                Me.tipoMonedaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaValor() As Date
            Get
                Return Me.fechaValorField
            End Get
            Set
                Me.fechaValorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaLimitePago() As Date
            Get
                Return Me.fechaLimitePagoField
            End Get
            Set
                Me.fechaLimitePagoField = value
            End Set
        End Property
        
        Public Property IBAN() As String
            Get
                Return Me.iBANField
            End Get
            Set
                Me.iBANField = value
            End Set
        End Property
        
        Public Property IdRemesa() As String
            Get
                Return Me.idRemesaField
            End Get
            Set
                Me.idRemesaField = value
            End Set
        End Property
    End Class
End Namespace
