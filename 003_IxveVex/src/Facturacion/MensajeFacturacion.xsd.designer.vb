Option Strict Off
Option Explicit On

Namespace Facturacion
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://localhost/elegibilidad", IsNullable:=false)>  _
Public Class MensajeFacturacion
    
    Private cabeceraField As Cabecera
    
    Private facturasField As Facturas
    
    Private otrosDatosFacturaField As OtrosDatosFactura
    
    Private anyField As System.Xml.XmlElement
    
    Private agenteSolicitanteField As String
    
    Private firmarField As String
    
    '''<remarks/>
    Public Property Cabecera() As Cabecera
        Get
            Return Me.cabeceraField
        End Get
        Set
            Me.cabeceraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Facturas() As Facturas
        Get
            Return Me.facturasField
        End Get
        Set
            Me.facturasField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property OtrosDatosFactura() As OtrosDatosFactura
        Get
            Return Me.otrosDatosFacturaField
        End Get
        Set
            Me.otrosDatosFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As System.Xml.XmlElement
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property AgenteSolicitante() As String
        Get
            Return Me.agenteSolicitanteField
        End Get
        Set
            Me.agenteSolicitanteField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Firmar() As String
        Get
            Return Me.firmarField
        End Get
        Set
            Me.firmarField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class Cabecera

    Private codigoREEEmpresaEmisoraField As String

    Private codigoREEEmpresaDestinoField As String

    Private codigoDelProcesoField As String

    Private codigoDePasoField As String

    Private codigoDeSolicitudField As String

    Private secuencialDeSolicitudField As String

    Private codigoField As String

    Private fechaSolicitudField As Date

    Private versionField As String

    '''<remarks/>
    Public Property CodigoREEEmpresaEmisora() As String
        Get
            Return Me.codigoREEEmpresaEmisoraField
        End Get
        Set(value As String)
            Me.codigoREEEmpresaEmisoraField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoREEEmpresaDestino() As String
        Get
            Return Me.codigoREEEmpresaDestinoField
        End Get
        Set(value As String)
            Me.codigoREEEmpresaDestinoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoDelProceso() As String
        Get
            Return Me.codigoDelProcesoField
        End Get
        Set(value As String)
            Me.codigoDelProcesoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoDePaso() As String
        Get
            Return Me.codigoDePasoField
        End Get
        Set(value As String)
            Me.codigoDePasoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoDeSolicitud() As String
        Get
            Return Me.codigoDeSolicitudField
        End Get
        Set(value As String)
            Me.codigoDeSolicitudField = value
        End Set
    End Property

    '''<remarks/>
    Public Property SecuencialDeSolicitud() As String
        Get
            Return Me.secuencialDeSolicitudField
        End Get
        Set(value As String)
            Me.secuencialDeSolicitudField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Codigo() As String
        Get
            Return Me.codigoField
        End Get
        Set(value As String)
            Me.codigoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property FechaSolicitud() As Date
        Get
            Return Me.fechaSolicitudField
        End Get
        Set(value As Date)
            Me.fechaSolicitudField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(value As String)
            Me.versionField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class OtrosDatosFactura
    
    Private sociedadMercantilEmisoraField As String
    
    Private sociedadMercantilDestinoField As String
    
    Private direccionEmisoraField As String
    
    Private direccionDestinoField As String
    
    '''<remarks/>
    Public Property SociedadMercantilEmisora() As String
        Get
            Return Me.sociedadMercantilEmisoraField
        End Get
        Set
            Me.sociedadMercantilEmisoraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SociedadMercantilDestino() As String
        Get
            Return Me.sociedadMercantilDestinoField
        End Get
        Set
            Me.sociedadMercantilDestinoField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DireccionEmisora() As String
        Get
            Return Me.direccionEmisoraField
        End Get
        Set
            Me.direccionEmisoraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DireccionDestino() As String
        Get
            Return Me.direccionDestinoField
        End Get
        Set
            Me.direccionDestinoField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class CuentaBancaria
    
    Private bancoField As String
    
    Private sucursalField As String
    
    Private dcField As String
    
    Private cuentaField As Long
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property Banco() As String
        Get
            Return Me.bancoField
        End Get
        Set
            Me.bancoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property Sucursal() As String
        Get
            Return Me.sucursalField
        End Get
        Set
            Me.sucursalField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DC() As String
        Get
            Return Me.dcField
        End Get
        Set
            Me.dcField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Cuenta() As Long
        Get
            Return Me.cuentaField
        End Get
        Set
            Me.cuentaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class TipoLimiteIntervaloLectura
    
    Private fechaHoraField As Date
    
    Private procedenciaField As Procedencia
    
    Private lecturaField As Decimal
    
    '''<remarks/>
    Public Property FechaHora() As Date
        Get
            Return Me.fechaHoraField
        End Get
        Set
            Me.fechaHoraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Procedencia() As Procedencia
        Get
            Return Me.procedenciaField
        End Get
        Set
            Me.procedenciaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Lectura() As Decimal
        Get
            Return Me.lecturaField
        End Get
        Set
            Me.lecturaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class TipoIVAIGIC
    
    Private baseImponibleField As Decimal
    
    Private porcentajeField As Decimal
    
    Private importeField As Decimal
    
    '''<remarks/>
    Public Property BaseImponible() As Decimal
        Get
            Return Me.baseImponibleField
        End Get
        Set
            Me.baseImponibleField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Porcentaje() As Decimal
        Get
            Return Me.porcentajeField
        End Get
        Set
            Me.porcentajeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set
            Me.importeField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class TipoDatosGeneralesFactura
    
    Private numeroFacturaField As String
    
    Private tipoFacturaField As TipoFactura
    
    Private indicativoFacturaRectificadoraField As TipoFacturaRectificadora
    
    Private numeroFacturaRectificadaField As String
    
    Private fechaFacturaField As Date
    
    Private cIFEmisoraField As String
    
    Private codigoFiscalFacturaField As String
    
    Private observacionesField As String
    
    Private importeTotalFacturaField As Decimal
    
    Private saldoFacturaField As Decimal
    
    Private saldoCobroField As Decimal
    
    Private tipoMonedaField As TipoMoneda
    
    '''<remarks/>
    Public Property NumeroFactura() As String
        Get
            Return Me.numeroFacturaField
        End Get
        Set
            Me.numeroFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property TipoFactura() As TipoFactura
        Get
            Return Me.tipoFacturaField
        End Get
        Set
            Me.tipoFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property IndicativoFacturaRectificadora() As TipoFacturaRectificadora
        Get
            Return Me.indicativoFacturaRectificadoraField
        End Get
        Set
            Me.indicativoFacturaRectificadoraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property NumeroFacturaRectificada() As String
        Get
            Return Me.numeroFacturaRectificadaField
        End Get
        Set
            Me.numeroFacturaRectificadaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaFactura() As Date
        Get
            Return Me.fechaFacturaField
        End Get
        Set
            Me.fechaFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property CIFEmisora() As String
        Get
            Return Me.cIFEmisoraField
        End Get
        Set
            Me.cIFEmisoraField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property CodigoFiscalFactura() As String
        Get
            Return Me.codigoFiscalFacturaField
        End Get
        Set
            Me.codigoFiscalFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Observaciones() As String
        Get
            Return Me.observacionesField
        End Get
        Set
            Me.observacionesField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImporteTotalFactura() As Decimal
        Get
            Return Me.importeTotalFacturaField
        End Get
        Set
            Me.importeTotalFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SaldoFactura() As Decimal
        Get
            Return Me.saldoFacturaField
        End Get
        Set
            Me.saldoFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SaldoCobro() As Decimal
        Get
            Return Me.saldoCobroField
        End Get
        Set
            Me.saldoCobroField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property TipoMoneda() As TipoMoneda
        Get
            Return Me.tipoMonedaField
        End Get
        Set
            Me.tipoMonedaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class IdCliente
    
    Private tipoCIFNIFField As TipoIdentificador
    
    Private identificadorField As String
    
    '''<remarks/>
    Public Property TipoCIFNIF() As TipoIdentificador
        Get
            Return Me.tipoCIFNIFField
        End Get
        Set
            Me.tipoCIFNIFField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Identificador() As String
        Get
            Return Me.identificadorField
        End Get
        Set
            Me.identificadorField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class TipoDireccionSuministro
    
    Private cUPSField As String
    
    Private municipioField As Long
    
    Private dirSuministroField As String
    
    '''<remarks/>
    Public Property CUPS() As String
        Get
            Return Me.cUPSField
        End Get
        Set
            Me.cUPSField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Municipio() As Long
        Get
            Return Me.municipioField
        End Get
        Set
            Me.municipioField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DirSuministro() As String
        Get
            Return Me.dirSuministroField
        End Get
        Set
            Me.dirSuministroField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class Facturas

    Private facturaATRField() As FacturasFacturaATR

    Private otrasFacturasField() As FacturasOtrasFacturas

    Private registroFinField As FacturasRegistroFin

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("FacturaATR")>
    Public Property FacturaATR() As FacturasFacturaATR()
        Get
            Return Me.facturaATRField
        End Get
        Set
            Me.facturaATRField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("OtrasFacturas")>
    Public Property OtrasFacturas() As FacturasOtrasFacturas()
        Get
            Return Me.otrasFacturasField
        End Get
        Set
            Me.otrasFacturasField = value
        End Set
    End Property

    '''<remarks/>
    Public Property RegistroFin() As FacturasRegistroFin
        Get
            Return Me.registroFinField
        End Get
        Set
            Me.registroFinField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATR
    
    Private datosGeneralesFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATR
    
    Private potenciaField As FacturasFacturaATRPotencia
    
    Private excesoPotenciaField As FacturasFacturaATRExcesoPotencia
    
    Private energiaActivaField As FacturasFacturaATREnergiaActiva
    
    Private energiaReactivaField As FacturasFacturaATREnergiaReactiva
    
    Private conceptoIEIVAField() As FacturasFacturaATRConceptoIEIVA
    
    Private impuestoElectricoField As FacturasFacturaATRImpuestoElectrico
    
    Private alquileresField As FacturasFacturaATRAlquileres
    
    Private importeInteresesField As Decimal
    
    Private importeInteresesFieldSpecified As Boolean
    
    Private conceptoIVAField() As FacturasFacturaATRConceptoIVA
    
    Private iVAField() As TipoIVAIGIC
    
    Private iVAIGICReducidoField() As TipoIVAIGIC
    
    Private refacturacionesField() As FacturasFacturaATRRefacturacion
    
    Private medidasField() As FacturasFacturaATRMedidas
    
    '''<remarks/>
    Public Property DatosGeneralesFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATR
        Get
            Return Me.datosGeneralesFacturaATRField
        End Get
        Set
            Me.datosGeneralesFacturaATRField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Potencia() As FacturasFacturaATRPotencia
        Get
            Return Me.potenciaField
        End Get
        Set
            Me.potenciaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ExcesoPotencia() As FacturasFacturaATRExcesoPotencia
        Get
            Return Me.excesoPotenciaField
        End Get
        Set
            Me.excesoPotenciaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EnergiaActiva() As FacturasFacturaATREnergiaActiva
        Get
            Return Me.energiaActivaField
        End Get
        Set
            Me.energiaActivaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EnergiaReactiva() As FacturasFacturaATREnergiaReactiva
        Get
            Return Me.energiaReactivaField
        End Get
        Set
            Me.energiaReactivaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ConceptoIEIVA")>  _
    Public Property ConceptoIEIVA() As FacturasFacturaATRConceptoIEIVA()
        Get
            Return Me.conceptoIEIVAField
        End Get
        Set
            Me.conceptoIEIVAField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImpuestoElectrico() As FacturasFacturaATRImpuestoElectrico
        Get
            Return Me.impuestoElectricoField
        End Get
        Set
            Me.impuestoElectricoField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Alquileres() As FacturasFacturaATRAlquileres
        Get
            Return Me.alquileresField
        End Get
        Set
            Me.alquileresField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImporteIntereses() As Decimal
        Get
            Return Me.importeInteresesField
        End Get
        Set
            Me.importeInteresesField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ImporteInteresesSpecified() As Boolean
        Get
            Return Me.importeInteresesFieldSpecified
        End Get
        Set
            Me.importeInteresesFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ConceptoIVA")>  _
    Public Property ConceptoIVA() As FacturasFacturaATRConceptoIVA()
        Get
            Return Me.conceptoIVAField
        End Get
        Set
            Me.conceptoIVAField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("IVA")>  _
    Public Property IVA() As TipoIVAIGIC()
        Get
            Return Me.iVAField
        End Get
        Set
            Me.iVAField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("IVAIGICReducido")>  _
    Public Property IVAIGICReducido() As TipoIVAIGIC()
        Get
            Return Me.iVAIGICReducidoField
        End Get
        Set
            Me.iVAIGICReducidoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Refacturacion", IsNullable:=false)>  _
    Public Property Refacturaciones() As FacturasFacturaATRRefacturacion()
        Get
            Return Me.refacturacionesField
        End Get
        Set
            Me.refacturacionesField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Medidas")>  _
    Public Property Medidas() As FacturasFacturaATRMedidas()
        Get
            Return Me.medidasField
        End Get
        Set
            Me.medidasField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATR
    
    Private direccionSuministroField As TipoDireccionSuministro
    
    Private clienteField As IdCliente
    
    Private contratoField As Long
    
    Private datosGeneralesFacturaField As TipoDatosGeneralesFactura
    
    Private datosFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
    
    '''<remarks/>
    Public Property DireccionSuministro() As TipoDireccionSuministro
        Get
            Return Me.direccionSuministroField
        End Get
        Set
            Me.direccionSuministroField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Cliente() As IdCliente
        Get
            Return Me.clienteField
        End Get
        Set
            Me.clienteField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Contrato() As Long
        Get
            Return Me.contratoField
        End Get
        Set
            Me.contratoField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DatosGeneralesFactura() As TipoDatosGeneralesFactura
        Get
            Return Me.datosGeneralesFacturaField
        End Get
        Set
            Me.datosGeneralesFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DatosFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
        Get
            Return Me.datosFacturaATRField
        End Get
        Set
            Me.datosFacturaATRField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
    
    Private tipoFacturacionField As TipoFacturacionATR
    
    Private fechaBOEField As Date
    
    Private codigoTarifaField As TarifaATR
    
    Private modoControlPotenciaField As ModoControlPotencia
    
    Private modoControlPotenciaFieldSpecified As Boolean
    
    Private indAltamedidoenBajaField As String
    
    Private periodoField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
    
    '''<remarks/>
    Public Property TipoFacturacion() As TipoFacturacionATR
        Get
            Return Me.tipoFacturacionField
        End Get
        Set
            Me.tipoFacturacionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaBOE() As Date
        Get
            Return Me.fechaBOEField
        End Get
        Set
            Me.fechaBOEField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property CodigoTarifa() As TarifaATR
        Get
            Return Me.codigoTarifaField
        End Get
        Set
            Me.codigoTarifaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ModoControlPotencia() As ModoControlPotencia
        Get
            Return Me.modoControlPotenciaField
        End Get
        Set
            Me.modoControlPotenciaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ModoControlPotenciaSpecified() As Boolean
        Get
            Return Me.modoControlPotenciaFieldSpecified
        End Get
        Set
            Me.modoControlPotenciaFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property IndAltamedidoenBaja() As String
        Get
            Return Me.indAltamedidoenBajaField
        End Get
        Set
            Me.indAltamedidoenBajaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Periodo() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
    
    Private fechaDesdeFacturaField As Date
    
    Private fechaHastaFacturaField As Date
    
    Private numeroMesesField As Decimal
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesdeFactura() As Date
        Get
            Return Me.fechaDesdeFacturaField
        End Get
        Set
            Me.fechaDesdeFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHastaFactura() As Date
        Get
            Return Me.fechaHastaFacturaField
        End Get
        Set
            Me.fechaHastaFacturaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property NumeroMeses() As Decimal
        Get
            Return Me.numeroMesesField
        End Get
        Set
            Me.numeroMesesField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotencia
    
    Private terminoPotenciaField() As FacturasFacturaATRPotenciaTerminoPotencia
    
    Private penalizacionNoICPField As String
    
    Private importeTotalTerminoPotenciaField As Decimal
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("TerminoPotencia")>  _
    Public Property TerminoPotencia() As FacturasFacturaATRPotenciaTerminoPotencia()
        Get
            Return Me.terminoPotenciaField
        End Get
        Set
            Me.terminoPotenciaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property PenalizacionNoICP() As String
        Get
            Return Me.penalizacionNoICPField
        End Get
        Set
            Me.penalizacionNoICPField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImporteTotalTerminoPotencia() As Decimal
        Get
            Return Me.importeTotalTerminoPotenciaField
        End Get
        Set
            Me.importeTotalTerminoPotenciaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotencia
    
    Private fechaDesdeField As Date
    
    Private fechaHastaField As Date
    
    Private periodoField() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesde() As Date
        Get
            Return Me.fechaDesdeField
        End Get
        Set
            Me.fechaDesdeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHasta() As Date
        Get
            Return Me.fechaHastaField
        End Get
        Set
            Me.fechaHastaField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
    
    Private potenciaContratadaField As String
    
    Private potenciaMaxDemandadaField As String
    
    Private potenciaAFacturarField As String
    
    Private precioPotenciaField As Decimal
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaContratada() As String
        Get
            Return Me.potenciaContratadaField
        End Get
        Set
            Me.potenciaContratadaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaMaxDemandada() As String
        Get
            Return Me.potenciaMaxDemandadaField
        End Get
        Set
            Me.potenciaMaxDemandadaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaAFacturar() As String
        Get
            Return Me.potenciaAFacturarField
        End Get
        Set
            Me.potenciaAFacturarField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property PrecioPotencia() As Decimal
        Get
            Return Me.precioPotenciaField
        End Get
        Set
            Me.precioPotenciaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRExcesoPotencia
    
    Private periodoField() As FacturasFacturaATRExcesoPotenciaPeriodo
    
    Private importeTotalExcesosField As Decimal
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
    Public Property Periodo() As FacturasFacturaATRExcesoPotenciaPeriodo()
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImporteTotalExcesos() As Decimal
        Get
            Return Me.importeTotalExcesosField
        End Get
        Set
            Me.importeTotalExcesosField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRExcesoPotenciaPeriodo
    
    Private valorExcesoPotenciaField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property ValorExcesoPotencia() As String
        Get
            Return Me.valorExcesoPotenciaField
        End Get
        Set
            Me.valorExcesoPotenciaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATREnergiaActiva
    
    Private terminoEnergiaActivaField() As FacturasFacturaATREnergiaActivaTerminoEnergiaActiva
    
    Private importeTotalEnergiaActivaField As Decimal
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaActiva")>  _
    Public Property TerminoEnergiaActiva() As FacturasFacturaATREnergiaActivaTerminoEnergiaActiva()
        Get
            Return Me.terminoEnergiaActivaField
        End Get
        Set
            Me.terminoEnergiaActivaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ImporteTotalEnergiaActiva() As Decimal
        Get
            Return Me.importeTotalEnergiaActivaField
        End Get
        Set
            Me.importeTotalEnergiaActivaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActiva
    
    Private fechaDesdeField As Date
    
    Private fechaHastaField As Date
    
    Private periodoField() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesde() As Date
        Get
            Return Me.fechaDesdeField
        End Get
        Set
            Me.fechaDesdeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHasta() As Date
        Get
            Return Me.fechaHastaField
        End Get
        Set
            Me.fechaHastaField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
    Public Property Periodo() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo()
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo
    
    Private valorEnergiaActivaField As Decimal
    
    Private precioEnergiaField As Decimal
    
    '''<remarks/>
    Public Property ValorEnergiaActiva() As Decimal
        Get
            Return Me.valorEnergiaActivaField
        End Get
        Set
            Me.valorEnergiaActivaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property PrecioEnergia() As Decimal
        Get
            Return Me.precioEnergiaField
        End Get
        Set
            Me.precioEnergiaField = value
        End Set
    End Property
End Class

End Namespace
