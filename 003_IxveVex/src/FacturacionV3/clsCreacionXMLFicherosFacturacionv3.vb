' Plain data classes that XmlSerializer maps to and from the invoice XML; every property is a bare
' get/set over a private backing field, and only the attributes decide element names, namespace,
' data types and which members appear. Data nests top-down: Facturas holds repeated FacturaATR and
' OtrasFacturas entries plus one RegistroFin, and each FacturaATR groups general data, power,
' energy, charges, taxes and measures. Optional value-type members come paired with an
' XxxSpecified flag that must be True before serializing, or the element is left out. No member
' validates, copies or defaults anything, so callers own every value they assign.
Imports System.Xml.Serialization

Namespace FacturacionV3

''' <summary>
''' Invoice header block, reached through
''' FacturasFacturaATRDatosGeneralesFacturaATR.DatosGeneralesFactura. Unlike the anonymous types
''' further down, it is a named XmlType, so other elements in the same namespace can reuse it.
''' Serializable allows runtime serialization, and DebuggerStepThrough makes the debugger skip these
''' trivial accessors. XmlSerializer writes the members in the order the properties are declared, so
''' reordering them changes the element order in the output.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class TipoDatosGeneralesFactura
    Inherits Object

    ''' <summary>
    ''' A String element: Nothing means the element is omitted entirely, while an empty string still
    ''' produces an empty element.
    ''' </summary>
    Private codigoFiscalFacturaField As String

    ''' <summary>
    ''' No Specified companion, so this element is always written; an instance that was never
    ''' assigned emits the type's default value.
    ''' </summary>
    Private tipoFacturaField As TipoFactura

    Private motivoFacturacionField As MotivoFacturacion

    ''' <summary>
    ''' Nothing here ties this code to TipoFactura or MotivoFacturacion; if it is left as Nothing,
    ''' the element is simply omitted, whatever the invoice type.
    ''' </summary>
    Private codigoFacturaRectificadaAnuladaField As String

    ''' <summary>
    ''' A reference-typed child, so it is omitted when Nothing and written as a nested element
    ''' otherwise.
    ''' </summary>
    Private expedienteField As Expediente

    ''' <summary>
    ''' A non-nullable Date with no Specified flag, so it is written even when never set, in which
    ''' case Date.MinValue goes out.
    ''' </summary>
    Private fechaFacturaField As Date

    Private identificadorEmisoraField As String

    Private comentariosField As String

    ''' <summary>
    ''' This value is always written; an unset total serializes as "0" and is never computed from
    ''' the line items in FacturasFacturaATR.
    ''' </summary>
    Private importeTotalFacturaField As Decimal

    Private saldoFacturaField As Decimal

    ''' <summary>
    ''' Gate for saldoFacturaField: the serializer reads this flag to decide whether SaldoFactura
    ''' appears, and sets it True when it reads that element back.
    ''' </summary>
    Private saldoFacturaFieldSpecified As Boolean

    Private tipoMonedaField As TipoMoneda

    Public Property CodigoFiscalFactura() As String
        Get
            Return Me.codigoFiscalFacturaField
        End Get
        Set(ByVal value As String)
            Me.codigoFiscalFacturaField = value
        End Set
    End Property

    Public Property TipoFactura() As TipoFactura
        Get
            Return Me.tipoFacturaField
        End Get
        Set(ByVal value As TipoFactura)
            Me.tipoFacturaField = value
        End Set
    End Property

    Public Property MotivoFacturacion() As MotivoFacturacion
        Get
            Return Me.motivoFacturacionField
        End Get
        Set(ByVal value As MotivoFacturacion)
            Me.motivoFacturacionField = value
        End Set
    End Property

    Public Property CodigoFacturaRectificadaAnulada() As String
        Get
            Return Me.codigoFacturaRectificadaAnuladaField
        End Get
        Set(ByVal value As String)
            Me.codigoFacturaRectificadaAnuladaField = value
        End Set
    End Property

    Public Property Expediente() As Expediente
        Get
            Return Me.expedienteField
        End Get
        Set(ByVal value As Expediente)
            Me.expedienteField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType "date" writes only the calendar part; any time of day on the assigned value is
    ''' dropped, and values read back carry midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaFactura() As Date
        Get
            Return Me.fechaFacturaField
        End Get
        Set(ByVal value As Date)
            Me.fechaFacturaField = value
        End Set
    End Property

    Public Property IdentificadorEmisora() As String
        Get
            Return Me.identificadorEmisoraField
        End Get
        Set(ByVal value As String)
            Me.identificadorEmisoraField = value
        End Set
    End Property

    Public Property Comentarios() As String
        Get
            Return Me.comentariosField
        End Get
        Set(ByVal value As String)
            Me.comentariosField = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal goes through invariant XML formatting with a dot separator whatever the thread
    ''' culture, and it keeps the value's scale: 125.40D is written as "125.40", not "125.4".
    ''' </summary>
    Public Property ImporteTotalFactura() As Decimal
        Get
            Return Me.importeTotalFacturaField
        End Get
        Set(ByVal value As Decimal)
            Me.importeTotalFacturaField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only while SaldoFacturaSpecified is True. For example, SaldoFactura = -20.00 with
    ''' the flag still False produces no element, so setting the amount alone is not enough.
    ''' </summary>
    Public Property SaldoFactura() As Decimal
        Get
            Return Me.saldoFacturaField
        End Get
        Set(ByVal value As Decimal)
            Me.saldoFacturaField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer pairs it with SaldoFactura
    ''' only by the "Specified" name suffix, so renaming either side silently breaks the pairing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property SaldoFacturaSpecified() As Boolean
        Get
            Return Me.saldoFacturaFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.saldoFacturaFieldSpecified = value
        End Set
    End Property

    Public Property TipoMoneda() As TipoMoneda
        Get
            Return Me.tipoMonedaField
        End Get
        Set(ByVal value As TipoMoneda)
            Me.tipoMonedaField = value
        End Set
    End Property

End Class


''' <summary>
''' Client identification block, used as the Cliente element of the ATR general data. It holds a
''' required identifier type and text, plus an optional person type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class IdCliente
    Inherits Object

    ''' <summary>
    ''' This element is always written, with its default value if never assigned.
    ''' </summary>
    Private tipoIdentificadorField As TipoIdentificador

    ''' <summary>
    ''' A free-text identifier that is neither checked against TipoIdentificador nor trimmed; when
    ''' it is Nothing, the element is omitted.
    ''' </summary>
    Private identificadorField As String

    Private tipoPersonaField As TipoPersona

    ''' <summary>
    ''' TipoPersona is emitted only while this flag is True. After deserializing, the flag is False
    ''' whenever the source had no TipoPersona element.
    ''' </summary>
    Private tipoPersonaFieldSpecified As Boolean

    Public Property TipoIdentificador() As TipoIdentificador
        Get
            Return Me.tipoIdentificadorField
        End Get
        Set(ByVal value As TipoIdentificador)
            Me.tipoIdentificadorField = value
        End Set
    End Property

    Public Property Identificador() As String
        Get
            Return Me.identificadorField
        End Get
        Set(ByVal value As String)
            Me.identificadorField = value
        End Set
    End Property

    Public Property TipoPersona() As TipoPersona
        Get
            Return Me.tipoPersonaField
        End Get
        Set(ByVal value As TipoPersona)
            Me.tipoPersonaField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from the XML and matched to TipoPersona by name; it has to be set explicitly
    ''' alongside the value when building output.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoPersonaSpecified() As Boolean
        Get
            Return Me.tipoPersonaFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.tipoPersonaFieldSpecified = value
        End Set
    End Property

End Class


''' <summary>
''' Postal address used as DireccionSuministro. Every text part is optional by being Nothing, and
''' the two enum parts rely on Specified flags. No field is checked against another; for example,
''' Calle and NumeroFinca may be present without TipoVia.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class Direccion
    Inherits Object

    Private paisField As String

    Private provinciaField As String

    Private municipioField As String

    Private poblacionField As String

    ''' <summary>
    ''' An enum value type, so it cannot be Nothing; whether it appears depends solely on
    ''' tipoViaFieldSpecified.
    ''' </summary>
    Private tipoViaField As TipoVia

    Private tipoViaFieldSpecified As Boolean

    ''' <summary>
    ''' Kept as a String, so leading zeros such as in "0123" survive the round trip; nothing checks
    ''' its length or whether it holds only digits.
    ''' </summary>
    Private codPostalField As String

    Private calleField As String

    Private numeroFincaField As String

    ''' <summary>
    ''' This field and the ones that follow (Escalera, Piso, Puerta) are free text with no format
    ''' rules; Nothing omits each one independently.
    ''' </summary>
    Private duplicadorFincaField As String

    Private escaleraField As String

    Private pisoField As String

    Private puertaField As String

    ''' <summary>
    ''' This enum goes out only with tipoAclaradorFincaFieldSpecified True; AclaradorFinca is a
    ''' separate String that is written whenever it is non-Nothing.
    ''' </summary>
    Private tipoAclaradorFincaField As TipoAclaradorFinca

    Private tipoAclaradorFincaFieldSpecified As Boolean

    Private aclaradorFincaField As String

    ''' <summary>
    ''' Element order in the output follows the order of these property declarations, starting with
    ''' Pais.
    ''' </summary>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set(ByVal value As String)
            Me.paisField = value
        End Set
    End Property

    Public Property Provincia() As String
        Get
            Return Me.provinciaField
        End Get
        Set(ByVal value As String)
            Me.provinciaField = value
        End Set
    End Property

    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(ByVal value As String)
            Me.municipioField = value
        End Set
    End Property

    Public Property Poblacion() As String
        Get
            Return Me.poblacionField
        End Get
        Set(ByVal value As String)
            Me.poblacionField = value
        End Set
    End Property

    Public Property TipoVia() As TipoVia
        Get
            Return Me.tipoViaField
        End Get
        Set(ByVal value As TipoVia)
            Me.tipoViaField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML output; it switches the TipoVia element on or off, and deserialization
    ''' sets it True only when TipoVia was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoViaSpecified() As Boolean
        Get
            Return Me.tipoViaFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.tipoViaFieldSpecified = value
        End Set
    End Property

    Public Property CodPostal() As String
        Get
            Return Me.codPostalField
        End Get
        Set(ByVal value As String)
            Me.codPostalField = value
        End Set
    End Property

    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set(ByVal value As String)
            Me.calleField = value
        End Set
    End Property

    Public Property NumeroFinca() As String
        Get
            Return Me.numeroFincaField
        End Get
        Set(ByVal value As String)
            Me.numeroFincaField = value
        End Set
    End Property

    Public Property DuplicadorFinca() As String
        Get
            Return Me.duplicadorFincaField
        End Get
        Set(ByVal value As String)
            Me.duplicadorFincaField = value
        End Set
    End Property

    Public Property Escalera() As String
        Get
            Return Me.escaleraField
        End Get
        Set(ByVal value As String)
            Me.escaleraField = value
        End Set
    End Property

    Public Property Piso() As String
        Get
            Return Me.pisoField
        End Get
        Set(ByVal value As String)
            Me.pisoField = value
        End Set
    End Property

    Public Property Puerta() As String
        Get
            Return Me.puertaField
        End Get
        Set(ByVal value As String)
            Me.puertaField = value
        End Set
    End Property

    Public Property TipoAclaradorFinca() As TipoAclaradorFinca
        Get
            Return Me.tipoAclaradorFincaField
        End Get
        Set(ByVal value As TipoAclaradorFinca)
            Me.tipoAclaradorFincaField = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with TipoAclaradorFinca through the "Specified" suffix; leave it False to
    ''' drop that element, even when the enum holds a meaningful value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoAclaradorFincaSpecified() As Boolean
        Get
            Return Me.tipoAclaradorFincaFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.tipoAclaradorFincaFieldSpecified = value
        End Set
    End Property

    Public Property AclaradorFinca() As String
        Get
            Return Me.aclaradorFincaField
        End Get
        Set(ByVal value As String)
            Me.aclaradorFincaField = value
        End Set
    End Property

End Class


''' <summary>
''' Container for a batch of invoices. It holds ATR invoices and other invoices as repeated
''' elements, followed by a single closing record.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
Public Class Facturas
    Inherits Object

    ''' <summary>
    ''' Backing array for the repeated FacturaATR elements; it stays Nothing until it is assigned or
    ''' filled by deserialization.
    ''' </summary>
    Private facturaATRField() As FacturasFacturaATR

    ''' <summary>
    ''' It is serialized after every FacturaATR element, because of declaration order, whatever
    ''' order the caller has in mind.
    ''' </summary>
    Private otrasFacturasField() As FacturasOtrasFacturas

    ''' <summary>
    ''' A single child element; when it is Nothing, no RegistroFin element is written.
    ''' </summary>
    Private registroFinField As FacturasRegistroFin

    ''' <summary>
    ''' XmlElement on an array makes each item a sibling FacturaATR element with no wrapper. Two
    ''' items produce two FacturaATR elements, then any OtrasFacturas, then RegistroFin. Nothing and
    ''' an empty array both produce no element, and reading creates a fresh array sized to the
    ''' elements found.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("FacturaATR")>  _
    Public Property FacturaATR() As FacturasFacturaATR()
        Get
            Return Me.facturaATRField
        End Get
        Set(ByVal value() As FacturasFacturaATR)
            Me.facturaATRField = value
        End Set
    End Property

    ''' <summary>
    ''' These elements are flattened the same way as FacturaATR; an empty array is indistinguishable
    ''' from Nothing in the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("OtrasFacturas")>  _
    Public Property OtrasFacturas() As FacturasOtrasFacturas()
        Get
            Return Me.otrasFacturasField
        End Get
        Set(ByVal value() As FacturasOtrasFacturas)
            Me.otrasFacturasField = value
        End Set
    End Property

    Public Property RegistroFin() As FacturasRegistroFin
        Get
            Return Me.registroFinField
        End Get
        Set(ByVal value As FacturasRegistroFin)
            Me.registroFinField = value
        End Set
    End Property

End Class


''' <summary>
''' One ATR invoice. AnonymousType means this type has no schema name of its own and exists only as
''' the content of a FacturaATR element. Its sections are written in declaration order, from
''' DatosGeneralesFacturaATR through InformacionAlConsumidor, and each reference-typed section is
''' omitted when Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATR
    Inherits Object

    ''' <summary>
    ''' This section carries address, client, contract and header data; nothing in this class
    ''' requires it to be set before serializing.
    ''' </summary>
    Private datosGeneralesFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATR

    Private potenciaField As FacturasFacturaATRPotencia

    Private excesoPotenciaField As FacturasFacturaATRExcesoPotencia

    Private energiaActivaField As FacturasFacturaATREnergiaActiva

    Private energiaReactivaField As FacturasFacturaATREnergiaReactiva

    Private energiaCapacitivaField As FacturasFacturaATREnergiaCapacitiva

    ''' <summary>
    ''' Repeated Autoconsumo items; unlike the single-object sections around it, this one can occur
    ''' zero or more times.
    ''' </summary>
    Private autoconsumoField() As FacturasFacturaATRAutoconsumo

    Private cargosField As FacturasFacturaATRCargos

    Private impuestoElectricoField As FacturasFacturaATRImpuestoElectrico

    Private alquileresField As FacturasFacturaATRAlquileres

    ''' <summary>
    ''' An optional amount, written only when importeInteresesFieldSpecified is True.
    ''' </summary>
    Private importeInteresesField As Decimal

    Private importeInteresesFieldSpecified As Boolean

    ''' <summary>
    ''' Repeated flat ConceptoRepercutible elements, each of type ConceptoRepercutibleFact.
    ''' </summary>
    Private conceptoRepercutibleField() As ConceptoRepercutibleFact

    ''' <summary>
    ''' IVA and IVAReducido share the element type TipoIVAIGIC; only the distinct element names let
    ''' the serializer tell which array an item belongs to when reading.
    ''' </summary>
    Private iVAField() As TipoIVAIGIC

    Private iVAReducidoField() As TipoIVAIGIC

    ''' <summary>
    ''' Repeated Medidas elements of MedidaFact; the property name is plural, but each item is its
    ''' own Medidas element.
    ''' </summary>
    Private medidasField() As MedidaFact

    Private informacionAlConsumidorField As FacturasFacturaATRInformacionAlConsumidor

    Public Property DatosGeneralesFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATR
        Get
            Return Me.datosGeneralesFacturaATRField
        End Get
        Set(ByVal value As FacturasFacturaATRDatosGeneralesFacturaATR)
            Me.datosGeneralesFacturaATRField = value
        End Set
    End Property

    Public Property Potencia() As FacturasFacturaATRPotencia
        Get
            Return Me.potenciaField
        End Get
        Set(ByVal value As FacturasFacturaATRPotencia)
            Me.potenciaField = value
        End Set
    End Property

    Public Property ExcesoPotencia() As FacturasFacturaATRExcesoPotencia
        Get
            Return Me.excesoPotenciaField
        End Get
        Set(ByVal value As FacturasFacturaATRExcesoPotencia)
            Me.excesoPotenciaField = value
        End Set
    End Property

    Public Property EnergiaActiva() As FacturasFacturaATREnergiaActiva
        Get
            Return Me.energiaActivaField
        End Get
        Set(ByVal value As FacturasFacturaATREnergiaActiva)
            Me.energiaActivaField = value
        End Set
    End Property

    Public Property EnergiaReactiva() As FacturasFacturaATREnergiaReactiva
        Get
            Return Me.energiaReactivaField
        End Get
        Set(ByVal value As FacturasFacturaATREnergiaReactiva)
            Me.energiaReactivaField = value
        End Set
    End Property

    Public Property EnergiaCapacitiva() As FacturasFacturaATREnergiaCapacitiva
        Get
            Return Me.energiaCapacitivaField
        End Get
        Set(ByVal value As FacturasFacturaATREnergiaCapacitiva)
            Me.energiaCapacitivaField = value
        End Set
    End Property

    ''' <summary>
    ''' Autoconsumo items are emitted as flat siblings placed between EnergiaCapacitiva and Cargos
    ''' in the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Autoconsumo")>  _
    Public Property Autoconsumo() As FacturasFacturaATRAutoconsumo()
        Get
            Return Me.autoconsumoField
        End Get
        Set(ByVal value() As FacturasFacturaATRAutoconsumo)
            Me.autoconsumoField = value
        End Set
    End Property

    Public Property Cargos() As FacturasFacturaATRCargos
        Get
            Return Me.cargosField
        End Get
        Set(ByVal value As FacturasFacturaATRCargos)
            Me.cargosField = value
        End Set
    End Property

    Public Property ImpuestoElectrico() As FacturasFacturaATRImpuestoElectrico
        Get
            Return Me.impuestoElectricoField
        End Get
        Set(ByVal value As FacturasFacturaATRImpuestoElectrico)
            Me.impuestoElectricoField = value
        End Set
    End Property

    Public Property Alquileres() As FacturasFacturaATRAlquileres
        Get
            Return Me.alquileresField
        End Get
        Set(ByVal value As FacturasFacturaATRAlquileres)
            Me.alquileresField = value
        End Set
    End Property

    ''' <summary>
    ''' For example, ImporteIntereses = 3.15 is written as "3.15" only after
    ''' ImporteInteresesSpecified is set to True; otherwise the element is dropped.
    ''' </summary>
    Public Property ImporteIntereses() As Decimal
        Get
            Return Me.importeInteresesField
        End Get
        Set(ByVal value As Decimal)
            Me.importeInteresesField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML and tied to ImporteIntereses by name; it is set True on read only when the
    ''' element exists.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ImporteInteresesSpecified() As Boolean
        Get
            Return Me.importeInteresesFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.importeInteresesFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the array replaces the whole list; there is no add method, so callers build the
    ''' full array first.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ConceptoRepercutible")>  _
    Public Property ConceptoRepercutible() As ConceptoRepercutibleFact()
        Get
            Return Me.conceptoRepercutibleField
        End Get
        Set(ByVal value() As ConceptoRepercutibleFact)
            Me.conceptoRepercutibleField = value
        End Set
    End Property

    ''' <summary>
    ''' The first TipoIVAIGIC list; every IVA element is written before any IVAReducido element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IVA")>  _
    Public Property IVA() As TipoIVAIGIC()
        Get
            Return Me.iVAField
        End Get
        Set(ByVal value() As TipoIVAIGIC)
            Me.iVAField = value
        End Set
    End Property

    ''' <summary>
    ''' These items are emitted only after all IVA items, following declaration order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IVAReducido")>  _
    Public Property IVAReducido() As TipoIVAIGIC()
        Get
            Return Me.iVAReducidoField
        End Get
        Set(ByVal value() As TipoIVAIGIC)
            Me.iVAReducidoField = value
        End Set
    End Property

    ''' <summary>
    ''' Each MedidaFact becomes one Medidas element; an empty array writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Medidas")>  _
    Public Property Medidas() As MedidaFact()
        Get
            Return Me.medidasField
        End Get
        Set(ByVal value() As MedidaFact)
            Me.medidasField = value
        End Set
    End Property

    Public Property InformacionAlConsumidor() As FacturasFacturaATRInformacionAlConsumidor
        Get
            Return Me.informacionAlConsumidorField
        End Get
        Set(ByVal value As FacturasFacturaATRInformacionAlConsumidor)
            Me.informacionAlConsumidorField = value
        End Set
    End Property

End Class


''' <summary>
''' General data of an ATR invoice: supply address, client, contract number, shared invoice header
''' and ATR-specific billing data. It is anonymous, so it appears only inside FacturaATR.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATR
    Inherits Object

    Private direccionSuministroField As Direccion

    Private clienteField As IdCliente

    ''' <summary>
    ''' A non-nullable Long, so it is always written ("0" if unset). On read, text that does not
    ''' parse as Int64 makes XmlSerializer throw InvalidOperationException.
    ''' </summary>
    Private codContratoField As Long

    ''' <summary>
    ''' Reuses the named header type TipoDatosGeneralesFactura, so that header's optional-field
    ''' rules apply here as well.
    ''' </summary>
    Private datosGeneralesFacturaField As TipoDatosGeneralesFactura

    Private datosFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR

    Public Property DireccionSuministro() As Direccion
        Get
            Return Me.direccionSuministroField
        End Get
        Set(ByVal value As Direccion)
            Me.direccionSuministroField = value
        End Set
    End Property

    Public Property Cliente() As IdCliente
        Get
            Return Me.clienteField
        End Get
        Set(ByVal value As IdCliente)
            Me.clienteField = value
        End Set
    End Property

    ''' <summary>
    ''' The contract number has no Specified flag and cannot be omitted from the output.
    ''' </summary>
    Public Property CodContrato() As Long
        Get
            Return Me.codContratoField
        End Get
        Set(ByVal value As Long)
            Me.codContratoField = value
        End Set
    End Property

    Public Property DatosGeneralesFactura() As TipoDatosGeneralesFactura
        Get
            Return Me.datosGeneralesFacturaField
        End Get
        Set(ByVal value As TipoDatosGeneralesFactura)
            Me.datosGeneralesFacturaField = value
        End Set
    End Property

    Public Property DatosFacturaATR() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
        Get
            Return Me.datosFacturaATRField
        End Get
        Set(ByVal value As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR)
            Me.datosFacturaATRField = value
        End Set
    End Property

End Class


''' <summary>
''' ATR billing details: legal reference date, tariff and supply classifications, loss measurement,
''' load curve and billing periods. Several members are optional through Specified flags; the rest
''' are value types that are always written.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
    Inherits Object

    ''' <summary>
    ''' Always written, in date-only form; Date.MinValue is written when it is never assigned.
    ''' </summary>
    Private fechaBOEField As Date

    Private tipoAutoconsumoField As TipoAutoconsumo

    ''' <summary>
    ''' The only switch for the TipoAutoconsumo element; there is no other way to omit the enum.
    ''' </summary>
    Private tipoAutoconsumoFieldSpecified As Boolean

    Private tipoSubseccionField As TipoSubseccion

    Private tipoCUPSField As TipoCUPS

    ''' <summary>
    ''' DuracionInfAnio and MarcaMedidaConPerdidas share the Indicativo type, but only
    ''' DuracionInfAnio can be omitted; MarcaMedidaConPerdidas has no Specified flag and is always
    ''' written.
    ''' </summary>
    Private duracionInfAnioField As Indicativo

    Private duracionInfAnioFieldSpecified As Boolean

    Private tarifaATRFactField As TarifaATRFact

    Private modoControlPotenciaField As ModoControlPotencia

    Private marcaMedidaConPerdidasField As Indicativo

    ''' <summary>
    ''' A Long, written only while vAsTrafoFieldSpecified is True; nothing links it to
    ''' MarcaMedidaConPerdidas.
    ''' </summary>
    Private vAsTrafoField As Long

    Private vAsTrafoFieldSpecified As Boolean

    ''' <summary>
    ''' Optional Decimal with no range check; any value, negative ones included, is written as
    ''' assigned once PorcentajePerdidasSpecified is True.
    ''' </summary>
    Private porcentajePerdidasField As Decimal

    Private porcentajePerdidasFieldSpecified As Boolean

    Private indicativoCurvaCargaField As IndicativoCurvaCarga

    ''' <summary>
    ''' PeriodoCCH and Periodo are independent objects; nothing compares their date ranges, and each
    ''' is omitted when Nothing.
    ''' </summary>
    Private periodoCCHField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH

    Private periodoField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo

    ''' <summary>
    ''' This enum is optional: it is written only when tipoPMFieldSpecified is True.
    ''' </summary>
    Private tipoPMField As TipoPM

    Private tipoPMFieldSpecified As Boolean

    ''' <summary>
    ''' FechaBOE is written as a date only, with no time part.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaBOE() As Date
        Get
            Return Me.fechaBOEField
        End Get
        Set(ByVal value As Date)
            Me.fechaBOEField = value
        End Set
    End Property

    Public Property TipoAutoconsumo() As TipoAutoconsumo
        Get
            Return Me.tipoAutoconsumoField
        End Get
        Set(ByVal value As TipoAutoconsumo)
            Me.tipoAutoconsumoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoAutoconsumoSpecified() As Boolean
        Get
            Return Me.tipoAutoconsumoFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.tipoAutoconsumoFieldSpecified = value
        End Set
    End Property

    Public Property TipoSubseccion() As TipoSubseccion
        Get
            Return Me.tipoSubseccionField
        End Get
        Set(ByVal value As TipoSubseccion)
            Me.tipoSubseccionField = value
        End Set
    End Property

    Public Property TipoCUPS() As TipoCUPS
        Get
            Return Me.tipoCUPSField
        End Get
        Set(ByVal value As TipoCUPS)
            Me.tipoCUPSField = value
        End Set
    End Property

    Public Property DuracionInfAnio() As Indicativo
        Get
            Return Me.duracionInfAnioField
        End Get
        Set(ByVal value As Indicativo)
            Me.duracionInfAnioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DuracionInfAnioSpecified() As Boolean
        Get
            Return Me.duracionInfAnioFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.duracionInfAnioFieldSpecified = value
        End Set
    End Property

    Public Property TarifaATRFact() As TarifaATRFact
        Get
            Return Me.tarifaATRFactField
        End Get
        Set(ByVal value As TarifaATRFact)
            Me.tarifaATRFactField = value
        End Set
    End Property

    Public Property ModoControlPotencia() As ModoControlPotencia
        Get
            Return Me.modoControlPotenciaField
        End Get
        Set(ByVal value As ModoControlPotencia)
            Me.modoControlPotenciaField = value
        End Set
    End Property

    Public Property MarcaMedidaConPerdidas() As Indicativo
        Get
            Return Me.marcaMedidaConPerdidasField
        End Get
        Set(ByVal value As Indicativo)
            Me.marcaMedidaConPerdidasField = value
        End Set
    End Property

    ''' <summary>
    ''' The value can be set without effect on the output; VAsTrafoSpecified must also be True for
    ''' it to appear.
    ''' </summary>
    Public Property VAsTrafo() As Long
        Get
            Return Me.vAsTrafoField
        End Get
        Set(ByVal value As Long)
            Me.vAsTrafoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property VAsTrafoSpecified() As Boolean
        Get
            Return Me.vAsTrafoFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.vAsTrafoFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' The value keeps its Decimal scale in the output; for example, 2.50 is written as "2.50".
    ''' </summary>
    Public Property PorcentajePerdidas() As Decimal
        Get
            Return Me.porcentajePerdidasField
        End Get
        Set(ByVal value As Decimal)
            Me.porcentajePerdidasField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PorcentajePerdidasSpecified() As Boolean
        Get
            Return Me.porcentajePerdidasFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.porcentajePerdidasFieldSpecified = value
        End Set
    End Property

    Public Property IndicativoCurvaCarga() As IndicativoCurvaCarga
        Get
            Return Me.indicativoCurvaCargaField
        End Get
        Set(ByVal value As IndicativoCurvaCarga)
            Me.indicativoCurvaCargaField = value
        End Set
    End Property

    Public Property PeriodoCCH() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
        Get
            Return Me.periodoCCHField
        End Get
        Set(ByVal value As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH)
            Me.periodoCCHField = value
        End Set
    End Property

    Public Property Periodo() As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
        Get
            Return Me.periodoField
        End Get
        Set(ByVal value As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo)
            Me.periodoField = value
        End Set
    End Property

    Public Property TipoPM() As TipoPM
        Get
            Return Me.tipoPMField
        End Get
        Set(ByVal value As TipoPM)
            Me.tipoPMField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML and paired with TipoPM by name; it stays False after reading a document
    ''' that lacks TipoPM.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property TipoPMSpecified() As Boolean
        Get
            Return Me.tipoPMFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.tipoPMFieldSpecified = value
        End Set
    End Property
End Class


''' <summary>
''' Billing period with a start date, an end date and a day count. All three are value types without
''' Specified flags, so they are always written.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
    Inherits Object

    Private fechaDesdeFacturaField As Date

    Private fechaHastaFacturaField As Date

    ''' <summary>
    ''' Not computed from the two dates here; whatever the caller assigns is written, including
    ''' fractional values, since the type is Decimal.
    ''' </summary>
    Private numeroDiasField As Decimal

    ''' <summary>
    ''' The date-only form means that a start and an end on the same day compare as equal once read
    ''' back.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesdeFactura() As Date
        Get
            Return Me.fechaDesdeFacturaField
        End Get
        Set(ByVal value As Date)
            Me.fechaDesdeFacturaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHastaFactura() As Date
        Get
            Return Me.fechaHastaFacturaField
        End Get
        Set(ByVal value As Date)
            Me.fechaHastaFacturaField = value
        End Set
    End Property

    Public Property NumeroDias() As Decimal
        Get
            Return Me.numeroDiasField
        End Get
        Set(ByVal value As Decimal)
            Me.numeroDiasField = value
        End Set
    End Property

End Class


''' <summary>
''' Active-energy term: a date range plus repeated Periodo items. Nothing checks that FechaDesde
''' precedes FechaHasta, or that the items fall within the range.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActiva
    Inherits Object

    Private fechaDesdeField As Date

    Private fechaHastaField As Date

    ''' <summary>
    ''' Flat repeated Periodo elements; Nothing and an empty array both emit no Periodo elements.
    ''' </summary>
    Private periodoField() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesde() As Date
        Get
            Return Me.fechaDesdeField
        End Get
        Set(ByVal value As Date)
            Me.fechaDesdeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHasta() As Date
        Get
            Return Me.fechaHastaField
        End Get
        Set(ByVal value As Date)
            Me.fechaHastaField = value
        End Set
    End Property

    ''' <summary>
    ''' The element name "Periodo" is reused by several unrelated types; only the enclosing element
    ''' decides which class an item deserializes into.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
    Public Property Periodo() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo()
        Get
            Return Me.periodoField
        End Get
        Set(ByVal value() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo)
            Me.periodoField = value
        End Set
    End Property

End Class


''' <summary>
''' Power section of an ATR invoice: one or more power terms, an optional penalty indicator and a
''' total amount.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotencia
    Inherits Object

    ''' <summary>
    ''' Repeated TerminoPotencia elements are written first, before PenalizacionNoICP and the total.
    ''' </summary>
    Private terminoPotenciaField() As FacturasFacturaATRPotenciaTerminoPotencia

    Private penalizacionNoICPField As Indicativo

    ''' <summary>
    ''' Gate for PenalizacionNoICP; while it is False, the Indicativo value is ignored on output.
    ''' </summary>
    Private penalizacionNoICPFieldSpecified As Boolean

    ''' <summary>
    ''' Always written and not derived from the term periods; a total that was never set goes out as
    ''' "0".
    ''' </summary>
    Private importeTotalTerminoPotenciaField As Decimal

    <System.Xml.Serialization.XmlElementAttribute("TerminoPotencia")>  _
    Public Property TerminoPotencia() As FacturasFacturaATRPotenciaTerminoPotencia()
        Get
            Return Me.terminoPotenciaField
        End Get
        Set(ByVal value() As FacturasFacturaATRPotenciaTerminoPotencia)
            Me.terminoPotenciaField = value
        End Set
    End Property

    Public Property PenalizacionNoICP() As Indicativo
        Get
            Return Me.penalizacionNoICPField
        End Get
        Set(ByVal value As Indicativo)
            Me.penalizacionNoICPField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML and recognized by the "Specified" suffix; after reading, it is True only
    ''' if the penalty element was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property PenalizacionNoICPSpecified() As Boolean
        Get
            Return Me.penalizacionNoICPFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.penalizacionNoICPFieldSpecified = value
        End Set
    End Property

    Public Property ImporteTotalTerminoPotencia() As Decimal
        Get
            Return Me.importeTotalTerminoPotenciaField
        End Get
        Set(ByVal value As Decimal)
            Me.importeTotalTerminoPotenciaField = value
        End Set
    End Property

End Class


''' <summary>
''' One power term covering a date range, with its per-period power details as repeated Periodo
''' elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotencia
    Inherits Object

    Private fechaDesdeField As Date

    Private fechaHastaField As Date

    ''' <summary>
    ''' Each item becomes one Periodo element under this term; an empty array writes none.
    ''' </summary>
    Private periodoField() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaDesde() As Date
        Get
            Return Me.fechaDesdeField
        End Get
        Set(ByVal value As Date)
            Me.fechaDesdeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property FechaHasta() As Date
        Get
            Return Me.fechaHastaField
        End Get
        Set(ByVal value As Date)
            Me.fechaHastaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
    Public Property Periodo() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo()
        Get
            Return Me.periodoField
        End Get
        Set(ByVal value() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo)
            Me.periodoField = value
        End Set
    End Property

End Class


''' <summary>
''' Per-period power figures: contracted, maximum demanded and billed power as integer text, a
''' price, and an optional surcharge.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>  _
Public Class FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
    Inherits Object

    ''' <summary>
    ''' Kept as a String because of the integer XML type; callers supply integer text such as
    ''' "3450", and this property performs no check.
    ''' </summary>
    Private potenciaContratadaField As String

    Private potenciaMaxDemandadaField As String

    Private potenciaAFacturarField As String

    ''' <summary>
    ''' Always written; nothing multiplies it by PotenciaAFacturar, so any amount has to be computed
    ''' elsewhere.
    ''' </summary>
    Private precioPotenciaField As Decimal

    Private recargoInfAnioField As Decimal

    ''' <summary>
    ''' RecargoInfAnio is written only while this flag is True; a value of 0 with the flag True is
    ''' still emitted as "0".
    ''' </summary>
    Private recargoInfAnioFieldSpecified As Boolean

    ''' <summary>
    ''' DataType "integer" requires the property to be a String; an unbounded XML integer has no
    ''' fixed .NET numeric type, so the text is stored as given.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaContratada() As String
        Get
            Return Me.potenciaContratadaField
        End Get
        Set(ByVal value As String)
            Me.potenciaContratadaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaMaxDemandada() As String
        Get
            Return Me.potenciaMaxDemandadaField
        End Get
        Set(ByVal value As String)
            Me.potenciaMaxDemandadaField = value
        End Set
    End Property

    ''' <summary>
    ''' Same integer-text rule as PotenciaContratada; Nothing omits the element, while an empty
    ''' string writes an empty one.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property PotenciaAFacturar() As String
        Get
            Return Me.potenciaAFacturarField
        End Get
        Set(ByVal value As String)
            Me.potenciaAFacturarField = value
        End Set
    End Property

    Public Property PrecioPotencia() As Decimal
        Get
            Return Me.precioPotenciaField
        End Get
        Set(ByVal value As Decimal)
            Me.precioPotenciaField = value
        End Set
    End Property

    ''' <summary>
    ''' An optional surcharge amount; setting it alone does not make it appear in the output.
    ''' </summary>
    Public Property RecargoInfAnio() As Decimal
        Get
            Return Me.recargoInfAnioField
        End Get
        Set(ByVal value As Decimal)
            Me.recargoInfAnioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property RecargoInfAnioSpecified() As Boolean
        Get
            Return Me.recargoInfAnioFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.recargoInfAnioFieldSpecified = value
        End Set
    End Property

End Class
End Namespace
