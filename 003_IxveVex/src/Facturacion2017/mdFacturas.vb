Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports ClosedXML.Excel
Imports System.Xml
Imports IxveVex.FacturacionTD
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Security
Imports System.Security.Cryptography
Imports Ionic.Zip

Namespace Facturacion2017
#Region "Clases Facturas"

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActiva
        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaDesde() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaHasta() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement("Periodo")>
        Public Property Periodo() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo()
    End Class

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva
        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaDesde() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaHasta() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement("Periodo")>
        Public Property Periodo() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo()
    End Class


    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasOtrasFacturas
        '''<comentarios/>
        Public Property DatosGeneralesOtrasFacturas() As FacturasOtrasFacturasDatosGeneralesOtrasFacturas

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement("ConceptoRepercutible")>
        Public Property ConceptoRepercutible() As ConceptoRepercutibleFact()

        '''<comentarios/>
        Public Property IVA() As TipoIVAIGIC

        '''<comentarios/>
        Public Property IVAReducido() As TipoIVAIGIC
    End Class

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasOtrasFacturasDatosGeneralesOtrasFacturas
        '''<comentarios/>
        Public Property DireccionSuministro() As Direccion

        '''<comentarios/>
        Public Property Cliente() As IdCliente

        '''<comentarios/>
        Public Property CodContrato() As Long

        '''<comentarios/>
        Public Property DatosGeneralesFactura() As TipoDatosGeneralesOtraFactura

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaBOE() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property FechaBOESpecified() As Boolean
    End Class

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasRegistroFin
        '''<comentarios/>
        Public Property ImporteTotal() As Decimal

        '''<comentarios/>
        Public Property SaldoTotalFacturacion() As Decimal

        '''<comentarios/>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property SaldoTotalFacturacionSpecified() As Boolean

        '''<comentarios/>
        Public Property TotalRecibos() As Decimal

        '''<comentarios/>
        Public Property TipoMoneda() As TipoMoneda

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaValor() As Date

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaLimitePago() As Date

        '''<comentarios/>
        Public Property IBAN() As String

        '''<comentarios/>
        Public Property IdRemesa() As String
    End Class


#End Region


End Namespace

Namespace FacturacionTD

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.6.1055.0"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType([Namespace]:="http://localhost/elegibilidad")>
    Public Class Cabecera
        ''' <summary>
        ''' None of these header properties carry XML attributes, so each is written as an element
        ''' named exactly after the property. A string left as Nothing is left out of the output
        ''' instead of being written as an empty element.
        ''' </summary>
        Public Property CodigoREEEmpresaEmisora() As String
        Public Property CodigoREEEmpresaDestino() As String
        Public Property CodigoDelProceso() As CodigoDelProceso
        Public Property CodigoDePaso() As CodigoDePaso
        Public Property CodigoDeSolicitud() As String
        Public Property SecuencialDeSolicitud() As String
        ''' <summary>
        ''' Unlike the date-only properties elsewhere in this file, FechaSolicitud has no DataType
        ''' of date, so it serializes as a full xs:dateTime with a time part. Being a non-nullable
        ''' Date with no Specified flag, it is always emitted, as 0001-01-01T00:00:00 if never
        ''' assigned.
        ''' </summary>
        Public Property FechaSolicitud() As Date
        ''' <summary>
        ''' When CUPS is Nothing, the serializer omits the element, like the other string properties
        ''' of this header.
        ''' </summary>
        Public Property CUPS() As String
    End Class

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.6.1055.0"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType([Namespace]:="http://localhost/elegibilidad")>
    Public Class TipoDatosGeneralesOtraFactura
        '''<comentarios/>
        Public Property CodigoFiscalFactura() As String

        '''<comentarios/>
        Public Property TipoFactura() As TipoFactura

        '''<comentarios/>
        Public Property MotivoFacturacion() As MotivoFacturacion

        '''<comentarios/>
        Public Property CodigoFacturaRectificadaAnulada() As String

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FechaFactura() As Date

        '''<comentarios/>
        Public Property IdentificadorEmisora() As String

        '''<comentarios/>
        Public Property Comentarios() As String

        '''<comentarios/>
        Public Property ImporteTotalFactura() As Decimal

        '''<comentarios/>
        Public Property SaldoFactura() As Decimal

        '''<comentarios/>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property SaldoFacturaSpecified() As Boolean

        '''<comentarios/>
        Public Property TipoMoneda() As TipoMoneda
    End Class

    '''<comentarios/>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.6.1055.0"),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategory("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFactModeloAparato
        '''<comentarios/>
        Public Property TipoAparato() As TipoAparato

        '''<comentarios/>
        Public Property MarcaAparato() As String

        '''<comentarios/>
        Public Property NumeroSerie() As String

        '''<comentarios/>
        Public Property TipoDHEdM() As TipoDHEdM

        '''<comentarios/>
        <System.Xml.Serialization.XmlElement("Integrador")>
        Public Property Integrador() As MedidaFactModeloAparatoIntegrador()
    End Class

    '''<comentarios/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class MedidaFactModeloAparatoIntegrador

        ''' <summary>
        ''' These private fields only back the public properties below. XmlSerializer reads and
        ''' writes through those public properties and never touches these fields directly.
        ''' </summary>
        Private magnitudField As MagnitudMedida

        Private codigoPeriodoField As TipoCodigoPeriodoDH

        ''' <summary>
        ''' ConstanteMultiplicadora has no Specified companion, so its element is written even when
        ''' the value is still the default 0.
        ''' </summary>
        Private constanteMultiplicadoraField As Decimal

        ''' <summary>
        ''' Kept as String because the property maps to xs:integer, which has no size limit. Storing
        ''' the digits as text avoids overflow that a fixed-width numeric type could hit on round
        ''' trip.
        ''' </summary>
        Private numeroRuedasEnterasField As String

        Private numeroRuedasDecimalesField As String

        ''' <summary>
        ''' Like the multiplier constant, the calculated consumption has no Specified flag, so it is
        ''' always serialized, as 0 if unset.
        ''' </summary>
        Private consumoCalculadoField As Decimal

        ''' <summary>
        ''' The reading limits are reference types, so a LecturaDesde or LecturaHasta left as
        ''' Nothing simply drops that element from the XML.
        ''' </summary>
        Private lecturaDesdeField As TipoLimiteIntervaloLectura

        Private lecturaHastaField As TipoLimiteIntervaloLectura

        ''' <summary>
        ''' Ajuste and Anomalia are likewise omitted from the output whenever they are Nothing. On
        ''' reading, they stay Nothing if the element was absent.
        ''' </summary>
        Private ajusteField As MedidaFactModeloAparatoIntegradorAjuste

        Private anomaliaField As MedidaFactModeloAparatoIntegradorAnomalia

        ''' <summary>
        ''' This Date has no DataType attribute, so it is written as xs:dateTime including the time
        ''' of the peak reading.
        ''' </summary>
        Private fechaHoraMaximetroField As Date

        ''' <summary>
        ''' This flag defaults to False, so FechaHoraMaximetro is not written unless it is set to
        ''' True. After deserializing, True means the element was present in the source XML.
        ''' </summary>
        Private fechaHoraMaximetroFieldSpecified As Boolean

        '''<comentarios/>
        Public Property Magnitud() As MagnitudMedida
            Get
                Return Me.magnitudField
            End Get
            Set(ByVal value As MagnitudMedida)
                Me.magnitudField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property CodigoPeriodo() As TipoCodigoPeriodoDH
            Get
                Return Me.codigoPeriodoField
            End Get
            Set(ByVal value As TipoCodigoPeriodoDH)
                Me.codigoPeriodoField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property ConstanteMultiplicadora() As Decimal
            Get
                Return Me.constanteMultiplicadoraField
            End Get
            Set(ByVal value As Decimal)
                ' The value is stored unchanged, with no range check, so zero or negative
                ' constants pass straight through to the XML.
                Me.constanteMultiplicadoraField = value
            End Set
        End Property

        '''<comentarios/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property NumeroRuedasEnteras() As String
            Get
                ' The text is returned as stored. This class does not check that it holds only
                ' digits, so a bad value surfaces only when the serializer processes it as
                ' xs:integer.
                Return Me.numeroRuedasEnterasField
            End Get
            Set(ByVal value As String)
                Me.numeroRuedasEnterasField = value
            End Set
        End Property

        '''<comentarios/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property NumeroRuedasDecimales() As String
            Get
                Return Me.numeroRuedasDecimalesField
            End Get
            Set(ByVal value As String)
                Me.numeroRuedasDecimalesField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property ConsumoCalculado() As Decimal
            Get
                Return Me.consumoCalculadoField
            End Get
            Set(ByVal value As Decimal)
                ' No check is made that this value agrees with the difference between the two
                ' readings. Whatever is assigned here is what gets serialized.
                Me.consumoCalculadoField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property LecturaDesde() As TipoLimiteIntervaloLectura
            Get
                Return Me.lecturaDesdeField
            End Get
            Set(ByVal value As TipoLimiteIntervaloLectura)
                Me.lecturaDesdeField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property LecturaHasta() As TipoLimiteIntervaloLectura
            Get
                Return Me.lecturaHastaField
            End Get
            Set(ByVal value As TipoLimiteIntervaloLectura)
                Me.lecturaHastaField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property Ajuste() As MedidaFactModeloAparatoIntegradorAjuste
            Get
                Return Me.ajusteField
            End Get
            Set(ByVal value As MedidaFactModeloAparatoIntegradorAjuste)
                Me.ajusteField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property Anomalia() As MedidaFactModeloAparatoIntegradorAnomalia
            Get
                Return Me.anomaliaField
            End Get
            Set(ByVal value As MedidaFactModeloAparatoIntegradorAnomalia)
                Me.anomaliaField = value
            End Set
        End Property

        '''<comentarios/>
        Public Property FechaHoraMaximetro() As Date
            Get
                Return Me.fechaHoraMaximetroField
            End Get
            Set(ByVal value As Date)
                ' Assigning a date here does not update the Specified flag. Callers must also set
                ' FechaHoraMaximetroSpecified to True, or the date is silently dropped when the
                ' object is serialized.
                Me.fechaHoraMaximetroField = value
            End Set
        End Property

        '''<comentarios/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property FechaHoraMaximetroSpecified() As Boolean
            Get
                ' XmlSerializer calls this getter before writing FechaHoraMaximetro and skips the
                ' element when it returns False. The XmlIgnore attribute keeps the flag itself out
                ' of the XML.
                Return Me.fechaHoraMaximetroFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                ' During deserialization, the serializer calls this setter with True when the
                ' FechaHoraMaximetro element is found. Code can therefore test the flag to tell a
                ' missing element from a present one.
                Me.fechaHoraMaximetroFieldSpecified = value
            End Set
        End Property

    End Class


End Namespace
