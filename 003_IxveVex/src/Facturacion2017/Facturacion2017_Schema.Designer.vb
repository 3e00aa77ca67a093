Option Strict Off
Option Explicit On

Imports System

Namespace Facturacion2017
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class Cabecera
        Inherits Object
        
        Private codigoREEEmpresaEmisoraField As String
        
        Private codigoREEEmpresaDestinoField As String
        
        Private codigoDelProcesoField As CodigoDelProceso
        
        Private codigoDePasoField As CodigoDePaso
        
        Private codigoDeSolicitudField As String
        
        Private secuencialDeSolicitudField As String
        
        Private fechaSolicitudField As System.DateTime
        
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
        
        Public Property FechaSolicitud() As System.DateTime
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class TipoDatosGeneralesOtraFactura
        Inherits Object
        
        Private codigoFiscalFacturaField As String
        
        Private tipoFacturaField As TipoFactura
        
        Private motivoFacturacionField As MotivoFacturacion
        
        Private codigoFacturaRectificadaAnuladaField As String
        
        Private fechaFacturaField As System.DateTime
        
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
        Public Property FechaFactura() As System.DateTime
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class MedidaFactModeloAparato
        Inherits Object
        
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class MedidaFactModeloAparatoIntegrador
        Inherits Object
        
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
        
        Private fechaHoraMaximetroField As System.DateTime
        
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
        
        Public Property FechaHoraMaximetro() As System.DateTime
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
    
End Namespace
