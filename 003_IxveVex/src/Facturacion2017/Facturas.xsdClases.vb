' Defines the object model that XmlSerializer maps to and from invoice XML in the schema namespace
' named on each XmlTypeAttribute. Facturas is the top of the tree: it holds repeated FacturaATR
' entries and a closing RegistroFin. Each FacturaATR groups general data (supply address, client,
' contract and dates), power and energy terms, taxes and measurements. The classes hold no logic;
' each property just reads or writes a private field. The meaning comes from the serialization
' attributes: optional value-type fields pair with a Specified flag, date fields drop the time of
' day, and some arrays are written as repeated sibling elements.
Option Strict On
Option Explicit On


Namespace Facturacion2017
    
    ''' <summary>
    ''' One passed-on charge line inside a FacturaATR. The amounts are stored as given and are never
    ''' checked against each other here. The class attributes keep the accessors out of the
    ''' debugger's step-in path and tie the XML type to the schema namespace.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Public Class ConceptoRepercutibleFact
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Reference-typed, so when left as Nothing the serializer writes no ConceptoRepercutible
        ''' element at all.
        ''' </summary>
        Private conceptoRepercutibleField As ConceptoRepercutible
        
        Private tipoImpositivoConceptoRepercutibleField As TipoImpositivo
        
        ''' <summary>
        ''' Holds the date values of an XML choice. Each entry is written under the element name
        ''' given by the same index in itemsElementNameField, so the two arrays are read in step.
        ''' </summary>
        Private itemsField() As Date
        
        ''' <summary>
        ''' Tells the serializer which element name each entry of itemsField uses. An entry here
        ''' with no partner in itemsField, or the reverse, breaks the index pairing that
        ''' serialization depends on.
        ''' </summary>
        Private itemsElementNameField() As ItemsChoiceType
        
        ''' <summary>
        ''' A Decimal with no Specified partner, so it is always written, as 0 when never assigned.
        ''' </summary>
        Private unidadesConceptoRepercutibleField As Decimal
        
        Private precioUnidadConceptoRepercutibleField As Decimal
        
        ''' <summary>
        ''' Not computed from units and price. A caller billing 3 units at 1.5 must store 4.5 here
        ''' itself, because nothing in this class multiplies the two.
        ''' </summary>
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
        
        ''' <summary>
        ''' Maps a single Date array onto three possible element names. XmlChoiceIdentifierAttribute
        ''' makes the serializer look up ItemsElementName(i) to choose among FechaDesde, FechaHasta
        ''' and FechaOperacion for Items(i). When reading, it fills both arrays in document order.
        ''' DataType date writes only the calendar day and drops any time of day.
        ''' </summary>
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
        
        ''' <summary>
        ''' XmlIgnoreAttribute keeps this choice array out of the XML, so the XmlElementAttribute
        ''' name on it has no effect. It exists only to drive the element names of Items.
        ''' </summary>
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
        
        ''' <summary>
        ''' Nothing means no Comentarios element is written. An empty string still writes an empty
        ''' element.
        ''' </summary>
        Public Property Comentarios() As String
            Get
                Return Me.comentariosField
            End Get
            Set
                Me.comentariosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' General invoice header data embedded in each FacturaATR. Reference-typed members are omitted
    ''' from the XML when Nothing. Value-typed members are written even when never set, apart from
    ''' SaldoFactura, which has a Specified flag.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Public Class TipoDatosGeneralesFactura
        Inherits Global.System.Object
        
        Private codigoFiscalFacturaField As String
        
        ''' <summary>
        ''' Enum-typed and without a Specified flag, so the serializer always emits it, using the
        ''' enum's default value if it was never assigned.
        ''' </summary>
        Private tipoFacturaField As TipoFactura
        
        Private motivoFacturacionField As MotivoFacturacion
        
        ''' <summary>
        ''' Optional in practice only because a Nothing string produces no element. No rule here
        ''' links it to the invoice type or reason.
        ''' </summary>
        Private codigoFacturaRectificadaAnuladaField As String
        
        Private expedienteField As Expediente
        
        ''' <summary>
        ''' Backs FechaFactura, which is written as an XML date. Any time of day stored here is lost
        ''' on a round trip.
        ''' </summary>
        Private fechaFacturaField As Date
        
        Private identificadorEmisoraField As String
        
        Private comentariosField As String
        
        ''' <summary>
        ''' Always serialized. An unset total appears as 0 rather than being left out.
        ''' </summary>
        Private importeTotalFacturaField As Decimal
        
        ''' <summary>
        ''' Optional value. It is written only when saldoFacturaFieldSpecified is True, because a
        ''' Decimal cannot be Nothing to signal absence.
        ''' </summary>
        Private saldoFacturaField As Decimal
        
        ''' <summary>
        ''' Presence flag for saldoFacturaField. Deserialization sets it to True when the element is
        ''' present, and callers must set it to True themselves for a value they assign to be
        ''' emitted.
        ''' </summary>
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
        
        ''' <summary>
        ''' DataType date writes only the date part, in the form XML Schema uses for dates.
        ''' </summary>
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
        
        ''' <summary>
        ''' Setting this alone is not enough. With SaldoFacturaSpecified left False, a balance of
        ''' 12.5 is silently left out of the output.
        ''' </summary>
        Public Property SaldoFactura() As Decimal
            Get
                Return Me.saldoFacturaField
            End Get
            Set
                Me.saldoFacturaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnoreAttribute stops the flag itself from appearing in the XML. The serializer still
        ''' reads it by its Name plus Specified naming to decide whether SaldoFactura is written.
        ''' </summary>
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
    
    ''' <summary>
    ''' Identifies the invoiced client by identifier type and value, with an optional person type.
    ''' The person type is emitted only when its Specified flag is True.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Public Class IdCliente
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Enum without a Specified flag, so it is always written, using the default value if never
        ''' set.
        ''' </summary>
        Private tipoIdentificadorField As TipoIdentificador
        
        ''' <summary>
        ''' Kept as text, so identifiers with letters or leading zeros survive unchanged.
        ''' </summary>
        Private identificadorField As String
        
        Private tipoPersonaField As TipoPersona
        
        ''' <summary>
        ''' Absence marker for tipoPersonaField. False, the default, keeps TipoPersona out of the
        ''' XML whatever value the enum field holds.
        ''' </summary>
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
        
        ''' <summary>
        ''' Must be set to True alongside TipoPersona for the person type to reach the output. The
        ''' serializer sets it to True when reading a document that carries the element.
        ''' </summary>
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
    
    ''' <summary>
    ''' Postal address of the supply point. Every part is a string, omitted when Nothing, except the
    ''' two enums TipoVia and TipoAclaradorFinca, which depend on their Specified flags.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Public Class Direccion
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Country, province and municipality are free text here, and no code list is enforced by
        ''' this class.
        ''' </summary>
        Private paisField As String
        
        Private provinciaField As String
        
        Private municipioField As String
        
        Private poblacionField As String
        
        ''' <summary>
        ''' Enum value that is serialized only when tipoViaFieldSpecified is True.
        ''' </summary>
        Private tipoViaField As TipoVia
        
        ''' <summary>
        ''' Defaults to False, so a new Direccion writes no TipoVia element until a caller sets
        ''' TipoViaSpecified.
        ''' </summary>
        Private tipoViaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Kept as a string, so a postal code with a leading zero keeps it. A numeric type would
        ''' drop the zero.
        ''' </summary>
        Private codPostalField As String
        
        Private calleField As String
        
        ''' <summary>
        ''' Building number stays text, so values with letters or ranges can be stored.
        ''' </summary>
        Private numeroFincaField As String
        
        Private duplicadorFincaField As String
        
        Private escaleraField As String
        
        Private pisoField As String
        
        Private puertaField As String
        
        ''' <summary>
        ''' Second optional enum of the address, gated by tipoAclaradorFincaFieldSpecified in the
        ''' same way as tipoViaField.
        ''' </summary>
        Private tipoAclaradorFincaField As TipoAclaradorFinca
        
        Private tipoAclaradorFincaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Free-text qualifier that sits next to TipoAclaradorFinca. No rule here requires the two
        ''' to be set together.
        ''' </summary>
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
        
        ''' <summary>
        ''' Ignored by the serializer as an element but read by it as the presence switch for
        ''' TipoVia.
        ''' </summary>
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
        
        ''' <summary>
        ''' Presence switch for TipoAclaradorFinca. While False, any value in that property stays
        ''' out of the XML.
        ''' </summary>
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
    
    ''' <summary>
    ''' Root container of an invoice file. It holds any number of FacturaATR and OtrasFacturas
    ''' entries and one RegistroFin. The arrays are written as repeated elements directly under this
    ''' element, with no wrapping list element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>  _
    Public Class Facturas
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Nothing or an empty array both result in no FacturaATR elements being written.
        ''' </summary>
        Private facturaATRField() As FacturasFacturaATR
        
        Private otrasFacturasField() As FacturasOtrasFacturas
        
        ''' <summary>
        ''' Single closing record. When Nothing, the serializer omits it.
        ''' </summary>
        Private registroFinField As FacturasRegistroFin
        
        ''' <summary>
        ''' XmlElementAttribute on an array makes each entry a sibling FacturaATR element instead of
        ''' nesting the entries under one container element. Deserialization collects consecutive
        ''' matches back into the array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("FacturaATR")>  _
        Public Property FacturaATR() As FacturasFacturaATR()
            Get
                Return Me.facturaATRField
            End Get
            Set
                Me.facturaATRField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same flattening as FacturaATR, under the element name OtrasFacturas.
        ''' </summary>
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
    
    ''' <summary>
    ''' One access-tariff invoice. AnonymousType marks it as the schema's unnamed type declared
    ''' inline under Facturas, which is why its class name joins the parent and element names. Its
    ''' children split the bill into general data, power, excess power, active and reactive energy,
    ''' electricity tax, rentals, interest, passed-on charges, VAT lines and measurements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATR
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Header block with the address, client, contract and invoice-level data.
        ''' </summary>
        Private datosGeneralesFacturaATRField As FacturasFacturaATRDatosGeneralesFacturaATR
        
        Private potenciaField As FacturasFacturaATRPotencia
        
        Private excesoPotenciaField As FacturasFacturaATRExcesoPotencia
        
        Private energiaActivaField As FacturasFacturaATREnergiaActiva
        
        Private energiaReactivaField As FacturasFacturaATREnergiaReactiva
        
        Private impuestoElectricoField As FacturasFacturaATRImpuestoElectrico
        
        Private alquileresField As FacturasFacturaATRAlquileres
        
        ''' <summary>
        ''' Optional interest amount. It is written only while importeInteresesFieldSpecified is
        ''' True.
        ''' </summary>
        Private importeInteresesField As Decimal
        
        ''' <summary>
        ''' Left False, so ImporteIntereses is dropped from the XML even when it holds a nonzero
        ''' amount.
        ''' </summary>
        Private importeInteresesFieldSpecified As Boolean
        
        ''' <summary>
        ''' Zero or more charge lines, written as repeated ConceptoRepercutible elements.
        ''' </summary>
        Private conceptoRepercutibleField() As ConceptoRepercutibleFact
        
        ''' <summary>
        ''' Standard and reduced VAT lines share the TipoIVAIGIC type. They are told apart only by
        ''' the element name each array is given.
        ''' </summary>
        Private iVAField() As TipoIVAIGIC
        
        Private iVAReducidoField() As TipoIVAIGIC
        
        ''' <summary>
        ''' Measurement records, each one written as its own Medidas element.
        ''' </summary>
        Private medidasField() As MedidaFact
        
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
        
        ''' <summary>
        ''' The serializer reads this flag to decide on ImporteIntereses but never writes the flag
        ''' itself.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImporteInteresesSpecified() As Boolean
            Get
                Return Me.importeInteresesFieldSpecified
            End Get
            Set
                Me.importeInteresesFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name is singular although the property holds an array, so a two-item array
        ''' produces two ConceptoRepercutible elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ConceptoRepercutible")>  _
        Public Property ConceptoRepercutible() As ConceptoRepercutibleFact()
            Get
                Return Me.conceptoRepercutibleField
            End Get
            Set
                Me.conceptoRepercutibleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry becomes one IVA element. A Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("IVA")>  _
        Public Property IVA() As TipoIVAIGIC()
            Get
                Return Me.iVAField
            End Get
            Set
                Me.iVAField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same repetition rule as IVA, under the element name IVAReducido.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("IVAReducido")>  _
        Public Property IVAReducido() As TipoIVAIGIC()
            Get
                Return Me.iVAReducidoField
            End Get
            Set
                Me.iVAReducidoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Repeated Medidas elements, one per MedidaFact entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Medidas")>  _
        Public Property Medidas() As MedidaFact()
            Get
                Return Me.medidasField
            End Get
            Set
                Me.medidasField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' General data of a FacturaATR. It joins the supply address, the client identity, a numeric
    ''' contract code, the shared invoice header and the tariff-specific block. Only CodContrato is
    ''' a value type, so it is the one member that is always present in the output.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRDatosGeneralesFacturaATR
        Inherits Global.System.Object
        
        Private direccionSuministroField As Direccion
        
        Private clienteField As IdCliente
        
        ''' <summary>
        ''' Long without a Specified partner, so it is written as 0 when a caller forgets to set it
        ''' instead of being omitted.
        ''' </summary>
        Private codContratoField As Long
        
        ''' <summary>
        ''' The shared invoice header, holding the code, type, date, totals and currency.
        ''' </summary>
        Private datosGeneralesFacturaField As TipoDatosGeneralesFactura
        
        ''' <summary>
        ''' Tariff-specific block, with the dates, tariff, power control and loss settings and the
        ''' billed periods.
        ''' </summary>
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
    
    ''' <summary>
    ''' Tariff data of the invoice. Several optional numeric and enum values each come with their
    ''' own Specified flag. The tariff, the loss mark and the load-curve indicator have no flag and
    ''' are therefore always written.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATR
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Written as an XML date through the attribute on FechaBOE. Any time of day is discarded.
        ''' </summary>
        Private fechaBOEField As Date
        
        Private tarifaATRFactField As TarifaATRFact
        
        Private modoControlPotenciaField As ModoControlPotencia
        
        ''' <summary>
        ''' Gates ModoControlPotencia. False keeps the control mode out of the XML.
        ''' </summary>
        Private modoControlPotenciaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Enum without a Specified flag, so it is written on every serialization.
        ''' </summary>
        Private marcaMedidaConPerdidasField As Indicativo
        
        ''' <summary>
        ''' Optional Long, serialized only while vAsTrafoFieldSpecified is True.
        ''' </summary>
        Private vAsTrafoField As Long
        
        Private vAsTrafoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional loss percentage, serialized only while porcentajePerdidasFieldSpecified is
        ''' True. It is stored as Decimal and not range-checked here.
        ''' </summary>
        Private porcentajePerdidasField As Decimal
        
        Private porcentajePerdidasFieldSpecified As Boolean
        
        Private indicativoCurvaCargaField As IndicativoCurvaCarga
        
        ''' <summary>
        ''' Two separate period blocks. Either one is left out of the XML when it is Nothing.
        ''' </summary>
        Private periodoCCHField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
        
        Private periodoField As FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaBOE() As Date
            Get
                Return Me.fechaBOEField
            End Get
            Set
                Me.fechaBOEField = value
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
        
        ''' <summary>
        ''' Read by the serializer to decide whether ModoControlPotencia is emitted. The flag itself
        ''' never appears in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ModoControlPotenciaSpecified() As Boolean
            Get
                Return Me.modoControlPotenciaFieldSpecified
            End Get
            Set
                Me.modoControlPotenciaFieldSpecified = value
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
        
        ''' <summary>
        ''' Assigning this does not set VAsTrafoSpecified. Both must be set for the value to be
        ''' serialized.
        ''' </summary>
        Public Property VAsTrafo() As Long
            Get
                Return Me.vAsTrafoField
            End Get
            Set
                Me.vAsTrafoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Presence switch for VAsTrafo, set to True on deserialization when the element is found.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property VAsTrafoSpecified() As Boolean
            Get
                Return Me.vAsTrafoFieldSpecified
            End Get
            Set
                Me.vAsTrafoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' A value of 3.5 is written only when PorcentajePerdidasSpecified is also True.
        ''' </summary>
        Public Property PorcentajePerdidas() As Decimal
            Get
                Return Me.porcentajePerdidasField
            End Get
            Set
                Me.porcentajePerdidasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Presence switch for PorcentajePerdidas. It is excluded from the XML by
        ''' XmlIgnoreAttribute.
        ''' </summary>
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
    End Class
    
    ''' <summary>
    ''' Billing period of the tariff data, given as start and end dates and a day count. All three
    ''' are value types and are always written.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodo
        Inherits Global.System.Object
        
        Private fechaDesdeFacturaField As Date
        
        Private fechaHastaFacturaField As Date
        
        ''' <summary>
        ''' Stored independently of the two dates. A period spanning 30 days needs 30 set here by
        ''' the caller, because nothing derives it from the dates.
        ''' </summary>
        Private numeroDiasField As Decimal
        
        ''' <summary>
        ''' Date-only serialization, so the time of day is lost.
        ''' </summary>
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
        
        ''' <summary>
        ''' Decimal, so a fractional day count can be carried. Nothing here checks it against the
        ''' dates.
        ''' </summary>
        Public Property NumeroDias() As Decimal
            Get
                Return Me.numeroDiasField
            End Get
            Set
                Me.numeroDiasField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Power term of the invoice. It holds one or more dated sub-terms, an optional penalty
    ''' indicator and a total amount. The total is stored as given and is not summed from the
    ''' sub-terms in this class.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRPotencia
        Inherits Global.System.Object
        
        ''' <summary>
        ''' Each entry is written as its own TerminoPotencia element under Potencia.
        ''' </summary>
        Private terminoPotenciaField() As FacturasFacturaATRPotenciaTerminoPotencia
        
        ''' <summary>
        ''' Optional indicator, written only while penalizacionNoICPFieldSpecified is True.
        ''' </summary>
        Private penalizacionNoICPField As Indicativo
        
        Private penalizacionNoICPFieldSpecified As Boolean
        
        ''' <summary>
        ''' Caller-supplied total with no Specified flag, so 0 is written when it is never set.
        ''' </summary>
        Private importeTotalTerminoPotenciaField As Decimal
        
        ''' <summary>
        ''' Array flattened into sibling TerminoPotencia elements. Nothing writes no terms.
        ''' </summary>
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
        
        ''' <summary>
        ''' Presence switch for PenalizacionNoICP. The flag itself is never serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PenalizacionNoICPSpecified() As Boolean
            Get
                Return Me.penalizacionNoICPFieldSpecified
            End Get
            Set
                Me.penalizacionNoICPFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of the TerminoPotencia entries. Keeping it equal to their priced sum is up
        ''' to the code that fills this object.
        ''' </summary>
        Public Property ImporteTotalTerminoPotencia() As Decimal
            Get
                Return Me.importeTotalTerminoPotenciaField
            End Get
            Set
                Me.importeTotalTerminoPotenciaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One dated stretch of the power term. It carries its own date range and a list of per-period
    ''' power values, and both dates are serialized as XML dates.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRPotenciaTerminoPotencia
        Inherits Global.System.Object
        
        Private fechaDesdeField As Date
        
        Private fechaHastaField As Date
        
        ''' <summary>
        ''' Entries are written as repeated Periodo elements, in array order.
        ''' </summary>
        Private periodoField() As FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
        
        ''' <summary>
        ''' Only the date part is written. A Date left unset still produces an element, holding the
        ''' minimum date value.
        ''' </summary>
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
        
        ''' <summary>
        ''' Singular element name over an array. Each
        ''' FacturasFacturaATRPotenciaTerminoPotenciaPeriodo becomes one Periodo element.
        ''' </summary>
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
    
    ''' <summary>
    ''' Power figures for one tariff period. The contracted, maximum demanded and billed power are
    ''' kept as strings typed as xs:integer, and the price is a Decimal.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRPotenciaTerminoPotenciaPeriodo
        Inherits Global.System.Object
        
        ''' <summary>
        ''' String-backed integer. The text is held as is, so a large value is not limited to a .NET
        ''' integer size.
        ''' </summary>
        Private potenciaContratadaField As String
        
        Private potenciaMaxDemandadaField As String
        
        Private potenciaAFacturarField As String
        
        Private precioPotenciaField As Decimal
        
        ''' <summary>
        ''' DataType integer describes the schema type while the property stays String. Callers must
        ''' supply integer text such as 4400, and a value like 4.4 does not fit that schema type.
        ''' </summary>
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
        
        ''' <summary>
        ''' Like the other two power figures, it is not derived here from the contracted and maximum
        ''' demanded power.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property PotenciaAFacturar() As String
            Get
                Return Me.potenciaAFacturarField
            End Get
            Set
                Me.potenciaAFacturarField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, as 0 when unset. The amount for the period is not computed from this
        ''' price in this class.
        ''' </summary>
        Public Property PrecioPotencia() As Decimal
            Get
                Return Me.precioPotenciaField
            End Get
            Set
                Me.precioPotenciaField = value
            End Set
        End Property
    End Class
    
End Namespace
