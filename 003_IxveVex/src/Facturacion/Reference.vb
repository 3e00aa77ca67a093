' Declares plain data classes that XmlSerializer fills from, and writes back to, XML elements in
' one fixed namespace, and that no code of their own reads or computes. Parent classes hold child
' objects or arrays of children: FacturasFacturaATREnergiaReactiva holds terms, each term holds
' periods, and FacturasFacturaATRMedidas holds Aparato items, each of which holds Integrador items
' with an optional Ajuste and Anomalia. Each property only reads or writes its private backing
' field, so no value is validated, derived or totalled here. Optional value-typed members come in
' pairs with a Boolean XxxSpecified property, and that flag, not the value, decides whether the
' element appears in the XML. No call order is needed beyond setting a value and its flag together
' before serializing.
Option Strict On
Option Explicit On


Namespace Facturacion
    
    ''' <summary>
    ''' The same attribute block sits on every class in this file. AnonymousType:=true binds the
    ''' class to a schema type that has no name of its own, so the element name comes from the
    ''' parent property that holds it. All child elements are read and written in the namespace
    ''' given here, so elements in any other namespace do not bind to these members.
    ''' SerializableAttribute lets runtime formatters copy the private fields, and
    ''' DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATREnergiaReactiva
        
        ''' <summary>
        ''' Starts as Nothing, and stays Nothing until a caller or the serializer assigns an array,
        ''' so check it before iterating.
        ''' </summary>
        Private terminoEnergiaReactivaField() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva
        
        ''' <summary>
        ''' Decimal cannot be Nothing and has no Specified partner, so the serializer always writes
        ''' this element, as 0 when it was never set.
        ''' </summary>
        Private importeTotalEnergiaReactivaField As Decimal
        
        ''' <summary>
        ''' Without a wrapper element, each array item maps to one TerminoEnergiaReactiva element
        ''' placed directly under the parent. Reading three such sibling elements gives a three-item
        ''' array, in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaReactiva")>  _
        Public Property TerminoEnergiaReactiva() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva()
            Get
                ' Returns the stored array reference itself, so a caller that changes an item
                ' changes this object's data as well.
                Return Me.terminoEnergiaReactivaField
            End Get
            Set
                ' Stores the caller's array reference without copying it, and accepts Nothing, in
                ' which case no TerminoEnergiaReactiva element is written.
                Me.terminoEnergiaReactivaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Has no XML attribute, so the element name equals the property name. The class does not
        ''' check it against the sum of the period values below it, and whoever fills the object
        ''' must keep the two consistent.
        ''' </summary>
        Public Property ImporteTotalEnergiaReactiva() As Decimal
            Get
                Return Me.importeTotalEnergiaReactivaField
            End Get
            Set
                Me.importeTotalEnergiaReactivaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva
        
        ''' <summary>
        ''' A Date with no Specified flag, so it is always written, as the default Date when it was
        ''' never assigned.
        ''' </summary>
        Private fechaDesdeField As Date
        
        Private fechaHastaField As Date
        
        Private periodoField() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo
        
        ''' <summary>
        ''' DataType "date" makes the serializer write only the calendar day. A value holding 14:30
        ''' on some day is written as that day alone, and reading it back gives midnight.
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
        
        ''' <summary>
        ''' Same date-only mapping as FechaDesde. Nothing here checks that FechaHasta falls after
        ''' FechaDesde.
        ''' </summary>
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
        ''' Each Periodo item is a sibling element under this term. A term with no periods leaves
        ''' the array as Nothing and writes no Periodo element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
        Public Property Periodo() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo
        
        ''' <summary>
        ''' The quantity and the price are stored side by side. The class multiplies nothing, so any
        ''' amount for the period has to be worked out by the code that uses it.
        ''' </summary>
        Private valorEnergiaReactivaField As Decimal
        
        Private precioEnergiaReactivaField As Decimal
        
        ''' <summary>
        ''' Always written, because it is a value type with no Specified flag, so 0 appears in the
        ''' XML when it was never set.
        ''' </summary>
        Public Property ValorEnergiaReactiva() As Decimal
            Get
                Return Me.valorEnergiaReactivaField
            End Get
            Set
                Me.valorEnergiaReactivaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written as well. A price that was never set goes out as 0, which the XML cannot
        ''' tell apart from a real price of zero.
        ''' </summary>
        Public Property PrecioEnergiaReactiva() As Decimal
            Get
                Return Me.precioEnergiaReactivaField
            End Get
            Set
                Me.precioEnergiaReactivaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRConceptoIEIVA
        
        ''' <summary>
        ''' Holds the Concepto value, which is only written when conceptoFieldSpecified is True.
        ''' </summary>
        Private conceptoField As TipoConcepto
        
        ''' <summary>
        ''' Backing flag for ConceptoSpecified. It starts False, so a new object writes no Concepto
        ''' element until this is set.
        ''' </summary>
        Private conceptoFieldSpecified As Boolean
        
        Private importeConceptoIEIVAField As Decimal
        
        Private importeConceptoIEIVAFieldSpecified As Boolean
        
        Private observacionesField As String
        
        Public Property Concepto() As TipoConcepto
            Get
                Return Me.conceptoField
            End Get
            Set
                Me.conceptoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. Because its name is the member name plus
        ''' "Specified", the serializer reads it to decide whether Concepto is written, and sets it
        ''' True when a parsed document contains Concepto. Assigning Concepto without setting this
        ''' to True silently drops the element on output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ConceptoSpecified() As Boolean
            Get
                Return Me.conceptoFieldSpecified
            End Get
            Set
                Me.conceptoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when ImporteConceptoIEIVASpecified is True. A value of 0 with the flag set
        ''' is still written, as 0.
        ''' </summary>
        Public Property ImporteConceptoIEIVA() As Decimal
            Get
                Return Me.importeConceptoIEIVAField
            End Get
            Set
                Me.importeConceptoIEIVAField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flag paired with ImporteConceptoIEIVA by name. After reading, False means the element
        ''' was absent and the Decimal holds its default.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImporteConceptoIEIVASpecified() As Boolean
            Get
                Return Me.importeConceptoIEIVAFieldSpecified
            End Get
            Set
                Me.importeConceptoIEIVAFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' A String is a reference, so Nothing leaves out the Observaciones element and an empty
        ''' string writes an empty element.
        ''' </summary>
        Public Property Observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRImpuestoElectrico
        
        ''' <summary>
        ''' The four members of this class are independent Decimals, all written on every
        ''' serialization. Importe is not calculated from BaseImponible, Coeficiente or Porcentaje
        ''' here.
        ''' </summary>
        Private baseImponibleField As Decimal
        
        Private coeficienteField As Decimal
        
        Private porcentajeField As Decimal
        
        Private importeField As Decimal
        
        Public Property BaseImponible() As Decimal
            Get
                Return Me.baseImponibleField
            End Get
            Set
                Me.baseImponibleField = value
            End Set
        End Property
        
        Public Property Coeficiente() As Decimal
            Get
                Return Me.coeficienteField
            End Get
            Set
                Me.coeficienteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Porcentaje is stored exactly as given. This class applies no scaling to it and never
        ''' uses it in a calculation.
        ''' </summary>
        Public Property Porcentaje() As Decimal
            Get
                Return Me.porcentajeField
            End Get
            Set
                Me.porcentajeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Importe is whatever the caller assigns, so keeping it consistent with the base and
        ''' percentage is up to the code that fills this object.
        ''' </summary>
        Public Property Importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set
                Me.importeField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRAlquileres
        
        ''' <summary>
        ''' The only member of the class. It is always written, and its value is 0 when the field
        ''' was never set.
        ''' </summary>
        Private importeFacturacionAlquileresField As Decimal
        
        Public Property ImporteFacturacionAlquileres() As Decimal
            Get
                Return Me.importeFacturacionAlquileresField
            End Get
            Set
                Me.importeFacturacionAlquileresField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRConceptoIVA
        
        ''' <summary>
        ''' Same layout as FacturasFacturaATRConceptoIEIVA, but it is a separate class with a
        ''' differently named amount element, so a change to one class is not carried into the
        ''' other.
        ''' </summary>
        Private conceptoField As TipoConcepto
        
        Private conceptoFieldSpecified As Boolean
        
        Private importeConceptoIVAField As Decimal
        
        Private importeConceptoIVAFieldSpecified As Boolean
        
        Private observacionesField As String
        
        Public Property Concepto() As TipoConcepto
            Get
                Return Me.conceptoField
            End Get
            Set
                Me.conceptoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ConceptoSpecified() As Boolean
            Get
                Return Me.conceptoFieldSpecified
            End Get
            Set
                Me.conceptoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Maps to the ImporteConceptoIVA element and is written only when
        ''' ImporteConceptoIVASpecified is True.
        ''' </summary>
        Public Property ImporteConceptoIVA() As Decimal
            Get
                Return Me.importeConceptoIVAField
            End Get
            Set
                Me.importeConceptoIVAField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Name-matched flag for ImporteConceptoIVA. Set it together with the value whenever you
        ''' build an object to serialize.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImporteConceptoIVASpecified() As Boolean
            Get
                Return Me.importeConceptoIVAFieldSpecified
            End Get
            Set
                Me.importeConceptoIVAFieldSpecified = value
            End Set
        End Property
        
        Public Property Observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRRefacturacion
        
        ''' <summary>
        ''' Unlike the Concepto members elsewhere in this file, Tipo has no Specified partner, so it
        ''' is written on every serialization.
        ''' </summary>
        Private tipoField As TipoConcepto
        
        Private rFechaDesdeField As Date
        
        ''' <summary>
        ''' Controls whether RFechaDesde is written. A parsed document without that element leaves
        ''' this False.
        ''' </summary>
        Private rFechaDesdeFieldSpecified As Boolean
        
        Private rFechaHastaField As Date
        
        Private rFechaHastaFieldSpecified As Boolean
        
        ''' <summary>
        ''' RConsumo has no Specified flag, so it is always present in the output even when
        ''' RFechaDesde and RFechaHasta are left out.
        ''' </summary>
        Private rConsumoField As Decimal
        
        Private importeTotalField As Decimal
        
        Private importeTotalFieldSpecified As Boolean
        
        Private observacionesField As String
        
        Public Property Tipo() As TipoConcepto
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Date-only mapping, so any time of day is dropped when written. The element is emitted
        ''' only when RFechaDesdeSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property RFechaDesde() As Date
            Get
                Return Me.rFechaDesdeField
            End Get
            Set
                Me.rFechaDesdeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property RFechaDesdeSpecified() As Boolean
            Get
                Return Me.rFechaDesdeFieldSpecified
            End Get
            Set
                Me.rFechaDesdeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same date-only mapping. Nothing checks its order against RFechaDesde, and either date
        ''' can be present without the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property RFechaHasta() As Date
            Get
                Return Me.rFechaHastaField
            End Get
            Set
                Me.rFechaHastaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property RFechaHastaSpecified() As Boolean
            Get
                Return Me.rFechaHastaFieldSpecified
            End Get
            Set
                Me.rFechaHastaFieldSpecified = value
            End Set
        End Property
        
        Public Property RConsumo() As Decimal
            Get
                Return Me.rConsumoField
            End Get
            Set
                Me.rConsumoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when ImporteTotalSpecified is True. It is not derived from RConsumo here.
        ''' </summary>
        Public Property ImporteTotal() As Decimal
            Get
                Return Me.importeTotalField
            End Get
            Set
                Me.importeTotalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImporteTotalSpecified() As Boolean
            Get
                Return Me.importeTotalFieldSpecified
            End Get
            Set
                Me.importeTotalFieldSpecified = value
            End Set
        End Property
        
        Public Property Observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRMedidas
        
        ''' <summary>
        ''' A String, so it is omitted from the XML when Nothing. The class applies no format or
        ''' length check to it.
        ''' </summary>
        Private codUnificadoPuntoSuministroField As String
        
        ''' <summary>
        ''' Holds the Aparato items, which are written as repeated sibling Aparato elements with no
        ''' wrapper.
        ''' </summary>
        Private aparatoField() As FacturasFacturaATRMedidasAparato
        
        Public Property CodUnificadoPuntoSuministro() As String
            Get
                Return Me.codUnificadoPuntoSuministroField
            End Get
            Set
                Me.codUnificadoPuntoSuministroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Aparato")>  _
        Public Property Aparato() As FacturasFacturaATRMedidasAparato()
            Get
                Return Me.aparatoField
            End Get
            Set
                Me.aparatoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRMedidasAparato
        
        ''' <summary>
        ''' Tipo, CodigoDH and the other members carry no Specified flag. The Strings are omitted
        ''' when Nothing, while the other values are written as they stand.
        ''' </summary>
        Private tipoField As TipoAparato
        
        Private marcaField As String
        
        Private numeroSerieField As String
        
        Private codigoDHField As TipoDH
        
        ''' <summary>
        ''' Each Aparato holds its own Integrador array. An Aparato with none leaves this Nothing
        ''' and writes no Integrador element.
        ''' </summary>
        Private integradorField() As FacturasFacturaATRMedidasAparatoIntegrador
        
        Public Property Tipo() As TipoAparato
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Marca() As String
            Get
                Return Me.marcaField
            End Get
            Set
                Me.marcaField = value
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
        
        Public Property CodigoDH() As TipoDH
            Get
                Return Me.codigoDHField
            End Get
            Set
                Me.codigoDHField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Integrador")>  _
        Public Property Integrador() As FacturasFacturaATRMedidasAparatoIntegrador()
            Get
                Return Me.integradorField
            End Get
            Set
                Me.integradorField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRMedidasAparatoIntegrador
        
        Private magnitudField As MagnitudMedida
        
        Private codigoPeriodoField As TipoCodigoPeriodoDH
        
        ''' <summary>
        ''' Stored as given. The class does not apply it to the readings or to ConsumoCalculado.
        ''' </summary>
        Private constanteMultiplicadoraField As Decimal
        
        Private numeroRuedasEnterasField As String
        
        Private numeroRuedasDecimalesField As String
        
        ''' <summary>
        ''' ConsumoCalculado is stored and not worked out from LecturaDesde, LecturaHasta or
        ''' ConstanteMultiplicadora. A reader of the XML gets exactly the value that was assigned.
        ''' </summary>
        Private consumoCalculadoField As Decimal
        
        Private lecturaDesdeField As TipoLimiteIntervaloLectura
        
        Private lecturaHastaField As TipoLimiteIntervaloLectura
        
        ''' <summary>
        ''' Ajuste and Anomalia are single optional child objects. When they are Nothing, their
        ''' elements are not written, and reading a document without them leaves them Nothing.
        ''' </summary>
        Private ajusteField As FacturasFacturaATRMedidasAparatoIntegradorAjuste
        
        Private anomaliaField As FacturasFacturaATRMedidasAparatoIntegradorAnomalia
        
        ''' <summary>
        ''' The only date member in this file without DataType "date", so it keeps both the date and
        ''' the time of day when written.
        ''' </summary>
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
        
        ''' <summary>
        ''' The schema integer type is bound to String, so this class keeps the digits as text and
        ''' converts nothing. Code that needs a number has to parse it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property NumeroRuedasEnteras() As String
            Get
                Return Me.numeroRuedasEnterasField
            End Get
            Set
                Me.numeroRuedasEnterasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same String mapping as NumeroRuedasEnteras. The two counts are stored independently and
        ''' nothing combines them.
        ''' </summary>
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
        
        Public Property Ajuste() As FacturasFacturaATRMedidasAparatoIntegradorAjuste
            Get
                Return Me.ajusteField
            End Get
            Set
                Me.ajusteField = value
            End Set
        End Property
        
        Public Property Anomalia() As FacturasFacturaATRMedidasAparatoIntegradorAnomalia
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
        
        ''' <summary>
        ''' XmlIgnore hides the flag itself. By its name it decides whether FechaHoraMaximetro is
        ''' written, so it stays False, and the element is left out, unless a caller or the parser
        ''' sets it.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRMedidasAparatoIntegradorAjuste
        
        ''' <summary>
        ''' Both members of Ajuste are required value elements that are always written.
        ''' AjustePorIntegrador is not applied to ConsumoCalculado by any code here.
        ''' </summary>
        Private codigoMotivoAjusteField As TipoMotivoAjuste
        
        Private ajustePorIntegradorField As Decimal
        
        Public Property CodigoMotivoAjuste() As TipoMotivoAjuste
            Get
                Return Me.codigoMotivoAjusteField
            End Get
            Set
                Me.codigoMotivoAjusteField = value
            End Set
        End Property
        
        Public Property AjustePorIntegrador() As Decimal
            Get
                Return Me.ajustePorIntegradorField
            End Get
            Set
                Me.ajustePorIntegradorField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRMedidasAparatoIntegradorAnomalia
        
        ''' <summary>
        ''' TipoAnomalia is always written, and TextoAnomalia only when it is not Nothing.
        ''' </summary>
        Private tipoAnomaliaField As AnomaliaMedida
        
        Private textoAnomaliaField As String
        
        Public Property TipoAnomalia() As AnomaliaMedida
            Get
                Return Me.tipoAnomaliaField
            End Get
            Set
                Me.tipoAnomaliaField = value
            End Set
        End Property
        
        Public Property TextoAnomalia() As String
            Get
                Return Me.textoAnomaliaField
            End Get
            Set
                Me.textoAnomaliaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasOtrasFacturas
        
        ''' <summary>
        ''' The general data is a single optional child, written only when it is not Nothing.
        ''' </summary>
        Private datosGeneralesOtrasFacturasField As FacturasOtrasFacturasDatosGeneralesOtrasFacturas
        
        ''' <summary>
        ''' Concepto items are written as repeated sibling elements. The class neither sums their
        ''' ImporteTotalConcepto values nor limits how many there are.
        ''' </summary>
        Private conceptoField() As FacturasOtrasFacturasConcepto
        
        Private iVAField As TipoIVAIGIC
        
        Private iVAIGICReducidoField As TipoIVAIGIC
        
        Public Property DatosGeneralesOtrasFacturas() As FacturasOtrasFacturasDatosGeneralesOtrasFacturas
            Get
                Return Me.datosGeneralesOtrasFacturasField
            End Get
            Set
                Me.datosGeneralesOtrasFacturasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Concepto")>  _
        Public Property Concepto() As FacturasOtrasFacturasConcepto()
            Get
                Return Me.conceptoField
            End Get
            Set
                Me.conceptoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IVA and IVAIGICReducido share the same type but map to two separate elements named after
        ''' their properties, so assigning one does not fill the other.
        ''' </summary>
        Public Property IVA() As TipoIVAIGIC
            Get
                Return Me.iVAField
            End Get
            Set
                Me.iVAField = value
            End Set
        End Property
        
        Public Property IVAIGICReducido() As TipoIVAIGIC
            Get
                Return Me.iVAIGICReducidoField
            End Get
            Set
                Me.iVAIGICReducidoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasOtrasFacturasDatosGeneralesOtrasFacturas
        
        Private direccionSuministroField As TipoDireccionSuministro
        
        ''' <summary>
        ''' A reference to an IdCliente object. It is written only when it is set.
        ''' </summary>
        Private clienteField As IdCliente
        
        ''' <summary>
        ''' Long cannot be Nothing and has no Specified flag, so the Contrato element always
        ''' appears, as 0 when it was never assigned.
        ''' </summary>
        Private contratoField As Long
        
        Private datosGeneralesFacturaField As TipoDatosGeneralesFactura
        
        Private lineaNegocioField As String
        
        Private fechaBOEField As Date
        
        Private fechaBOEFieldSpecified As Boolean
        
        Public Property DireccionSuministro() As TipoDireccionSuministro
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
        
        Public Property Contrato() As Long
            Get
                Return Me.contratoField
            End Get
            Set
                Me.contratoField = value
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
        
        Public Property LineaNegocio() As String
            Get
                Return Me.lineaNegocioField
            End Get
            Set
                Me.lineaNegocioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Date-only mapping, written only when FechaBOESpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaBOE() As Date
            Get
                Return Me.fechaBOEField
            End Get
            Set
                Me.fechaBOEField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Name-matched flag for FechaBOE. Leave it False to omit the date entirely rather than
        ''' writing a default day.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasOtrasFacturasConcepto
        
        Private tipoConceptoField As TipoConcepto
        
        ''' <summary>
        ''' UnidadesConcepto and ImporteUnidadConcepto are optional, but ImporteTotalConcepto is
        ''' always written. The class does not multiply units by unit price: 3 units at 2.50 are
        ''' stored as given, and ImporteTotalConcepto remains whatever was assigned, 0 if nothing
        ''' was.
        ''' </summary>
        Private unidadesConceptoField As Decimal
        
        Private unidadesConceptoFieldSpecified As Boolean
        
        Private importeUnidadConceptoField As Decimal
        
        Private importeUnidadConceptoFieldSpecified As Boolean
        
        Private importeTotalConceptoField As Decimal
        
        Public Property TipoConcepto() As TipoConcepto
            Get
                Return Me.tipoConceptoField
            End Get
            Set
                Me.tipoConceptoField = value
            End Set
        End Property
        
        Public Property UnidadesConcepto() As Decimal
            Get
                Return Me.unidadesConceptoField
            End Get
            Set
                Me.unidadesConceptoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flag for UnidadesConcepto. It must be True for the units element to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property UnidadesConceptoSpecified() As Boolean
            Get
                Return Me.unidadesConceptoFieldSpecified
            End Get
            Set
                Me.unidadesConceptoFieldSpecified = value
            End Set
        End Property
        
        Public Property ImporteUnidadConcepto() As Decimal
            Get
                Return Me.importeUnidadConceptoField
            End Get
            Set
                Me.importeUnidadConceptoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flag for ImporteUnidadConcepto, and it works the same way as UnidadesConceptoSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImporteUnidadConceptoSpecified() As Boolean
            Get
                Return Me.importeUnidadConceptoFieldSpecified
            End Get
            Set
                Me.importeUnidadConceptoFieldSpecified = value
            End Set
        End Property
        
        Public Property ImporteTotalConcepto() As Decimal
            Get
                Return Me.importeTotalConceptoField
            End Get
            Set
                Me.importeTotalConceptoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasRegistroFin
        
        ''' <summary>
        ''' Every member of this closing class has a value type or is an object that is written when
        ''' set. None of the Decimals has a Specified flag, so all four totals always appear, as 0
        ''' when they were never set.
        ''' </summary>
        Private importeTotalField As Decimal
        
        Private saldoTotalFacturacionField As Decimal
        
        Private saldoTotalCobroField As Decimal
        
        Private totalRecibosField As Decimal
        
        Private tipoMonedaField As TipoMoneda
        
        Private fechaValorField As Date
        
        Private fechaLimitePagoField As Date
        
        Private cuentaBancariaField As CuentaBancaria
        
        Private idRemesaField As String
        
        ''' <summary>
        ''' ImporteTotal, the two balances and TotalRecibos are stored independently. Nothing here
        ''' sums the invoices or checks one total against another.
        ''' </summary>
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
        
        Public Property SaldoTotalCobro() As Decimal
            Get
                Return Me.saldoTotalCobroField
            End Get
            Set
                Me.saldoTotalCobroField = value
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
        
        ''' <summary>
        ''' Date-only mapping with no Specified flag, so a date that was never set is written as the
        ''' default Date.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaValor() As Date
            Get
                Return Me.fechaValorField
            End Get
            Set
                Me.fechaValorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same date-only rule as FechaValor. No ordering between the two dates is enforced.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaLimitePago() As Date
            Get
                Return Me.fechaLimitePagoField
            End Get
            Set
                Me.fechaLimitePagoField = value
            End Set
        End Property
        
        Public Property CuentaBancaria() As CuentaBancaria
            Get
                Return Me.cuentaBancariaField
            End Get
            Set
                Me.cuentaBancariaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Omitted from the XML when Nothing. It is stored as free text with no format check.
        ''' </summary>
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
