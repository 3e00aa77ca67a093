Imports System.Xml.Serialization

Namespace FacturacionTD
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://localhost/elegibilidad")>  _
Public Class ConceptoRepercutibleFact
    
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
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://localhost/elegibilidad")>  _
Public Class TipoDatosGeneralesFactura
    
    Private codigoFiscalFacturaField As String
    
    Private tipoFacturaField As TipoFactura
    
    Private motivoFacturacionField As MotivoFacturacion
    
    Private codigoFacturaRectificadaAnuladaField As String
    
    Private expedienteField As Expediente
    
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
    
    Public Property Expediente() As Expediente
        Get
            Return Me.expedienteField
        End Get
        Set
            Me.expedienteField = value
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
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://localhost/elegibilidad")>  _
Public Class IdCliente
    
    Private tipoIdentificadorField As TipoIdentificador
    
    Private identificadorField As String
    
    Private tipoPersonaField As TipoPersona
    
    Private tipoPersonaFieldSpecified As Boolean
    
    Public Property TipoIdentificador() As TipoIdentificador
        Get
            Return Me.tipoIdentificadorField
        End Get
        Set
            Me.tipoIdentificadorField = value
        End Set
    End Property
    
    Public Property Identificador() As String
        Get
            Return Me.identificadorField
        End Get
        Set
            Me.identificadorField = value
        End Set
    End Property
    
    Public Property TipoPersona() As TipoPersona
        Get
            Return Me.tipoPersonaField
        End Get
        Set
            Me.tipoPersonaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoPersonaSpecified() As Boolean
        Get
            Return Me.tipoPersonaFieldSpecified
        End Get
        Set
            Me.tipoPersonaFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://localhost/elegibilidad")>  _
Public Class Direccion
    
    Private paisField As String
    
    Private provinciaField As String
    
    Private municipioField As String
    
    Private poblacionField As String
    
    Private tipoViaField As TipoVia
    
    Private tipoViaFieldSpecified As Boolean
    
    Private codPostalField As String
    
    Private calleField As String
    
    Private numeroFincaField As String
    
    Private duplicadorFincaField As String
    
    Private escaleraField As String
    
    Private pisoField As String
    
    Private puertaField As String
    
    Private tipoAclaradorFincaField As TipoAclaradorFinca
    
    Private tipoAclaradorFincaFieldSpecified As Boolean
    
    Private aclaradorFincaField As String
    
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set
            Me.paisField = value
        End Set
    End Property
    
    Public Property Provincia() As String
        Get
            Return Me.provinciaField
        End Get
        Set
            Me.provinciaField = value
        End Set
    End Property
    
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set
            Me.municipioField = value
        End Set
    End Property
    
    Public Property Poblacion() As String
        Get
            Return Me.poblacionField
        End Get
        Set
            Me.poblacionField = value
        End Set
    End Property
    
    Public Property TipoVia() As TipoVia
        Get
            Return Me.tipoViaField
        End Get
        Set
            Me.tipoViaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoViaSpecified() As Boolean
        Get
            Return Me.tipoViaFieldSpecified
        End Get
        Set
            Me.tipoViaFieldSpecified = value
        End Set
    End Property
    
    Public Property CodPostal() As String
        Get
            Return Me.codPostalField
        End Get
        Set
            Me.codPostalField = value
        End Set
    End Property
    
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set
            Me.calleField = value
        End Set
    End Property
    
    Public Property NumeroFinca() As String
        Get
            Return Me.numeroFincaField
        End Get
        Set
            Me.numeroFincaField = value
        End Set
    End Property
    
    Public Property DuplicadorFinca() As String
        Get
            Return Me.duplicadorFincaField
        End Get
        Set
            Me.duplicadorFincaField = value
        End Set
    End Property
    
    Public Property Escalera() As String
        Get
            Return Me.escaleraField
        End Get
        Set
            Me.escaleraField = value
        End Set
    End Property
    
    Public Property Piso() As String
        Get
            Return Me.pisoField
        End Get
        Set
            Me.pisoField = value
        End Set
    End Property
    
    Public Property Puerta() As String
        Get
            Return Me.puertaField
        End Get
        Set
            Me.puertaField = value
        End Set
    End Property
    
    Public Property TipoAclaradorFinca() As TipoAclaradorFinca
        Get
            Return Me.tipoAclaradorFincaField
        End Get
        Set
            Me.tipoAclaradorFincaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoAclaradorFincaSpecified() As Boolean
        Get
            Return Me.tipoAclaradorFincaFieldSpecified
        End Get
        Set
            Me.tipoAclaradorFincaFieldSpecified = value
        End Set
    End Property
    
    Public Property AclaradorFinca() As String
        Get
            Return Me.aclaradorFincaField
        End Get
        Set
            Me.aclaradorFincaField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://localhost/elegibilidad")>  _
Public Class Facturas
    
    Private facturaATRField() As FacturasFacturaATR
    
    Private otrasFacturasField() As FacturasOtrasFacturas
    
    Private registroFinField As FacturasRegistroFin
    
    <System.Xml.Serialization.XmlElementAttribute("FacturaATR")>  _
    Public Property FacturaATR() As FacturasFacturaATR()
        Get
            Return Me.facturaATRField
        End Get
        Set
            Me.facturaATRField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("OtrasFacturas")>  _
    Public Property OtrasFacturas() As FacturasOtrasFacturas()
        Get
            Return Me.otrasFacturasField
        End Get
        Set
            Me.otrasFacturasField = value
        End Set
    End Property
    
    Public Property RegistroFin() As FacturasRegistroFin
        Get
            Return Me.registroFinField
        End Get
        Set
            Me.registroFinField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATR
    
    Private datosGeneralesFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATR
    
    Private potenciaField As FacturasFacturaATRPotencia
    
    Private excesoPotenciaField As FacturasFacturaATRExcesoPotencia
    
    Private energiaActivaField As FacturasFacturaATREnergiaActiva
    
    Private energiaReactivaField As FacturasFacturaATREnergiaReactiva
    
    Private energiaCapacitivaField As FacturasFacturaATREnergiaCapacitiva
    
    Private autoconsumoField As FacturasFacturaATRAutoconsumo
    
    Private cargosField As FacturasFacturaATRCargos
    
    Private impuestoElectricoField As FacturasFacturaATRImpuestoElectrico
    
    Private alquileresField As FacturasFacturaATRAlquileres
    
    Private importeInteresesField As Decimal
    
    Private importeInteresesFieldSpecified As Boolean
    
    Private conceptoRepercutibleField() As ConceptoRepercutibleFact
    
    Private iVAField() As TipoIVAIGIC
    
    Private iVAReducidoField() As TipoIVAIGIC
    
    Private medidasField() As MedidaFact
    
    Private informacionAlConsumidorField As FacturasFacturaATRInformacionAlConsumidor
    
    Public Property DatosGeneralesFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATR
        Get
            Return Me.datosGeneralesFacturaATRField
        End Get
        Set
            Me.datosGeneralesFacturaATRField = value
        End Set
    End Property
    
    Public Property Potencia() As FacturasFacturaATRPotencia
        Get
            Return Me.potenciaField
        End Get
        Set
            Me.potenciaField = value
        End Set
    End Property
    
    Public Property ExcesoPotencia() As FacturasFacturaATRExcesoPotencia
        Get
            Return Me.excesoPotenciaField
        End Get
        Set
            Me.excesoPotenciaField = value
        End Set
    End Property
    
    Public Property EnergiaActiva() As FacturasFacturaATREnergiaActiva
        Get
            Return Me.energiaActivaField
        End Get
        Set
            Me.energiaActivaField = value
        End Set
    End Property
    
    Public Property EnergiaReactiva() As FacturasFacturaATREnergiaReactiva
        Get
            Return Me.energiaReactivaField
        End Get
        Set
            Me.energiaReactivaField = value
        End Set
    End Property
    
    Public Property EnergiaCapacitiva() As FacturasFacturaATREnergiaCapacitiva
        Get
            Return Me.energiaCapacitivaField
        End Get
        Set
            Me.energiaCapacitivaField = value
        End Set
    End Property
    
    Public Property Autoconsumo() As FacturasFacturaATRAutoconsumo
        Get
            Return Me.autoconsumoField
        End Get
        Set
            Me.autoconsumoField = value
        End Set
    End Property
    
    Public Property Cargos() As FacturasFacturaATRCargos
        Get
            Return Me.cargosField
        End Get
        Set
            Me.cargosField = value
        End Set
    End Property
    
    Public Property ImpuestoElectrico() As FacturasFacturaATRImpuestoElectrico
        Get
            Return Me.impuestoElectricoField
        End Get
        Set
            Me.impuestoElectricoField = value
        End Set
    End Property
    
    Public Property Alquileres() As FacturasFacturaATRAlquileres
        Get
            Return Me.alquileresField
        End Get
        Set
            Me.alquileresField = value
        End Set
    End Property
    
    Public Property ImporteIntereses() As Decimal
        Get
            Return Me.importeInteresesField
        End Get
        Set
            Me.importeInteresesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ImporteInteresesSpecified() As Boolean
        Get
            Return Me.importeInteresesFieldSpecified
        End Get
        Set
            Me.importeInteresesFieldSpecified = value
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
    
    <System.Xml.Serialization.XmlElementAttribute("IVA")>  _
    Public Property IVA() As TipoIVAIGIC()
        Get
            Return Me.iVAField
        End Get
        Set
            Me.iVAField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("IVAReducido")>  _
    Public Property IVAReducido() As TipoIVAIGIC()
        Get
            Return Me.iVAReducidoField
        End Get
        Set
            Me.iVAReducidoField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("Medidas")>  _
    Public Property Medidas() As MedidaFact()
        Get
            Return Me.medidasField
        End Get
        Set
            Me.medidasField = value
        End Set
    End Property
    
    Public Property InformacionAlConsumidor() As FacturasFacturaATRInformacionAlConsumidor
        Get
            Return Me.informacionAlConsumidorField
        End Get
        Set
            Me.informacionAlConsumidorField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATR
    
    Private direccionSuministroField As Direccion
    
    Private clienteField As IdCliente
    
    Private codContratoField As Long
    
    Private datosGeneralesFacturaField As TipoDatosGeneralesFactura
    
    Private datosFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
    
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
    
    Public Property DatosGeneralesFactura() As TipoDatosGeneralesFactura
        Get
            Return Me.datosGeneralesFacturaField
        End Get
        Set
            Me.datosGeneralesFacturaField = value
        End Set
    End Property
    
    Public Property DatosFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
        Get
            Return Me.datosFacturaATRField
        End Get
        Set
            Me.datosFacturaATRField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
    
    Private fechaBOEField As Date
    
    Private tipoAutoconsumoField As TipoAutoconsumo
    
    Private cAUField As String
    
    Private duracionInfAnioField As Indicativo
    
    Private tarifaATRFactField As TarifaATRFact
    
    Private modoControlPotenciaField As ModoControlPotencia
    
    Private marcaMedidaConPerdidasField As Indicativo
    
    Private vAsTrafoField As Long
    
    Private vAsTrafoFieldSpecified As Boolean
    
    Private porcentajePerdidasField As Decimal
    
    Private porcentajePerdidasFieldSpecified As Boolean
    
    Private indicativoCurvaCargaField As IndicativoCurvaCarga
    
    Private periodoCCHField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
    
    Private periodoField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
    
    Private tipoPMField As TipoPM
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaBOE() As Date
        Get
            Return Me.fechaBOEField
        End Get
        Set
            Me.fechaBOEField = value
        End Set
    End Property
    
    Public Property TipoAutoconsumo() As TipoAutoconsumo
        Get
            Return Me.tipoAutoconsumoField
        End Get
        Set
            Me.tipoAutoconsumoField = value
        End Set
    End Property
    
    Public Property CAU() As String
        Get
            Return Me.cAUField
        End Get
        Set
            Me.cAUField = value
        End Set
    End Property
    
    Public Property DuracionInfAnio() As Indicativo
        Get
            Return Me.duracionInfAnioField
        End Get
        Set
            Me.duracionInfAnioField = value
        End Set
    End Property
    
    Public Property TarifaATRFact() As TarifaATRFact
        Get
            Return Me.tarifaATRFactField
        End Get
        Set
            Me.tarifaATRFactField = value
        End Set
    End Property
    
    Public Property ModoControlPotencia() As ModoControlPotencia
        Get
            Return Me.modoControlPotenciaField
        End Get
        Set
            Me.modoControlPotenciaField = value
        End Set
    End Property
    
    Public Property MarcaMedidaConPerdidas() As Indicativo
        Get
            Return Me.marcaMedidaConPerdidasField
        End Get
        Set
            Me.marcaMedidaConPerdidasField = value
        End Set
    End Property
    
    Public Property VAsTrafo() As Long
        Get
            Return Me.vAsTrafoField
        End Get
        Set
            Me.vAsTrafoField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property VAsTrafoSpecified() As Boolean
        Get
            Return Me.vAsTrafoFieldSpecified
        End Get
        Set
            Me.vAsTrafoFieldSpecified = value
        End Set
    End Property
    
    Public Property PorcentajePerdidas() As Decimal
        Get
            Return Me.porcentajePerdidasField
        End Get
        Set
            Me.porcentajePerdidasField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PorcentajePerdidasSpecified() As Boolean
        Get
            Return Me.porcentajePerdidasFieldSpecified
        End Get
        Set
            Me.porcentajePerdidasFieldSpecified = value
        End Set
    End Property
    
    Public Property IndicativoCurvaCarga() As IndicativoCurvaCarga
        Get
            Return Me.indicativoCurvaCargaField
        End Get
        Set
            Me.indicativoCurvaCargaField = value
        End Set
    End Property
    
    Public Property PeriodoCCH() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
        Get
            Return Me.periodoCCHField
        End Get
        Set
            Me.periodoCCHField = value
        End Set
    End Property
    
    Public Property Periodo() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
    
    Public Property TipoPM() As TipoPM
        Get
            Return Me.tipoPMField
        End Get
        Set
            Me.tipoPMField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
    
    Private fechaDesdeFacturaField As Date
    
    Private fechaHastaFacturaField As Date
    
    Private numeroDiasField As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesdeFactura() As Date
        Get
            Return Me.fechaDesdeFacturaField
        End Get
        Set
            Me.fechaDesdeFacturaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHastaFactura() As Date
        Get
            Return Me.fechaHastaFacturaField
        End Get
        Set
            Me.fechaHastaFacturaField = value
        End Set
    End Property
    
    Public Property NumeroDias() As Decimal
        Get
            Return Me.numeroDiasField
        End Get
        Set
            Me.numeroDiasField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotencia
    
    Private terminoPotenciaField() As FacturasFacturaATRPotenciaTerminoPotencia
    
    Private penalizacionNoICPField As Indicativo
    
    Private penalizacionNoICPFieldSpecified As Boolean
    
    Private importeTotalTerminoPotenciaField As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute("TerminoPotencia")>  _
    Public Property TerminoPotencia() As FacturasFacturaATRPotenciaTerminoPotencia()
        Get
            Return Me.terminoPotenciaField
        End Get
        Set
            Me.terminoPotenciaField = value
        End Set
    End Property
    
    Public Property PenalizacionNoICP() As Indicativo
        Get
            Return Me.penalizacionNoICPField
        End Get
        Set
            Me.penalizacionNoICPField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PenalizacionNoICPSpecified() As Boolean
        Get
            Return Me.penalizacionNoICPFieldSpecified
        End Get
        Set
            Me.penalizacionNoICPFieldSpecified = value
        End Set
    End Property
    
    Public Property ImporteTotalTerminoPotencia() As Decimal
        Get
            Return Me.importeTotalTerminoPotenciaField
        End Get
        Set
            Me.importeTotalTerminoPotenciaField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotencia
    
    Private fechaDesdeField As Date
    
    Private fechaHastaField As Date
    
    Private periodoField() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesde() As Date
        Get
            Return Me.fechaDesdeField
        End Get
        Set
            Me.fechaDesdeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHasta() As Date
        Get
            Return Me.fechaHastaField
        End Get
        Set
            Me.fechaHastaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
    Public Property Periodo() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo()
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
    
    Private potenciaContratadaField As String
    
    Private potenciaMaxDemandadaField As String
    
    Private potenciaAFacturarField As String
    
    Private precioPotenciaField As Decimal
    
    Private recargoInfAnioField As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaContratada() As String
        Get
            Return Me.potenciaContratadaField
        End Get
        Set
            Me.potenciaContratadaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaMaxDemandada() As String
        Get
            Return Me.potenciaMaxDemandadaField
        End Get
        Set
            Me.potenciaMaxDemandadaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaAFacturar() As String
        Get
            Return Me.potenciaAFacturarField
        End Get
        Set
            Me.potenciaAFacturarField = value
        End Set
    End Property
    
    Public Property PrecioPotencia() As Decimal
        Get
            Return Me.precioPotenciaField
        End Get
        Set
            Me.precioPotenciaField = value
        End Set
    End Property
    
    Public Property RecargoInfAnio() As Decimal
        Get
            Return Me.recargoInfAnioField
        End Get
        Set
            Me.recargoInfAnioField = value
        End Set
    End Property
End Class
End Namespace
