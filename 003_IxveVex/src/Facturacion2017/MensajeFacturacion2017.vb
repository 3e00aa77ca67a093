' CNMC invoice-file (F1) schema classes, namespace http://localhost/elegibilidad, as xsd.exe writes them; only the types the existing pieces of this namespace refer to.

Namespace Facturacion2017

    ''' <summary>
    ''' This is the document's root element, named after the class and placed in the given
    ''' namespace. AnonymousType leaves its type unnamed in an exported schema. Child elements are
    ''' written in the order the properties are declared, Cabecera before Facturas. A property left
    ''' as Nothing produces no element.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://localhost/elegibilidad", IsNullable:=False)>
    Public Class MensajeFacturacion
        Public Property Cabecera As Cabecera
        Public Property Facturas As Facturas
    End Class

    ''' <summary>
    ''' All three values are Decimal, a value type with no Specified companion here. They are
    ''' therefore always written, as 0 when unset.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TipoIVAIGIC
        Public Property BaseImponible As Decimal
        Public Property Porcentaje As Decimal
        Public Property Importe As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TipoLimiteIntervaloLectura
        ''' <summary>
        ''' No DataType is given, so the serializer writes a full date and time. A UTC or local Kind
        ''' adds a zone marker to the output text.
        ''' </summary>
        Public Property FechaHora As Date
        ''' <summary>
        ''' Because this is an enum, it is always written. If never assigned, it holds the first
        ''' declared member of its type.
        ''' </summary>
        Public Property Procedencia As Procedencia
        Public Property Lectura As Decimal
    End Class

    ''' <summary>
    ''' Each string is left out of the output when Nothing. It is written as an empty element when
    ''' set to an empty string.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class Expediente
        Public Property NumeroExpediente As String
        Public Property CodigoSolicitud As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFact
        Public Property CodPM As String
        ''' <summary>
        ''' XmlElement on an array flattens it: each item becomes a sibling ModeloAparato element
        ''' after CodPM, with no wrapping container. A Nothing or empty array writes no elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ModeloAparato")>
        Public Property ModeloAparato As MedidaFactModeloAparato()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFactModeloAparatoIntegradorAjuste
        ''' <summary>
        ''' This is a value type, so it is always written even if never set. Comentarios is written
        ''' only when it is not Nothing.
        ''' </summary>
        Public Property CodigoMotivoAjuste As TipoMotivoAjuste
        Public Property AjustePorIntegrador As Decimal
        Public Property Comentarios As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFactModeloAparatoIntegradorAnomalia
        ''' <summary>
        ''' TipoAnomalia is always emitted. Its default is the first member of its enum, so an unset
        ''' anomaly still appears in the output.
        ''' </summary>
        Public Property TipoAnomalia As AnomaliaMedida
        Public Property Comentarios As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
        ''' <summary>
        ''' DataType "date" writes only the calendar day, as xs:date. The time part is dropped on
        ''' write and comes back as midnight on read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaDesdeCCH As Date
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaHastaCCH As Date
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRExcesoPotencia
        ''' <summary>
        ''' Each period becomes its own Periodo element, and a Nothing array writes none.
        ''' ImporteTotalExcesos follows them and is not computed from them by this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>
        Public Property Periodo As FacturasFacturaATRExcesoPotenciaPeriodo()
        Public Property ImporteTotalExcesos As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRExcesoPotenciaPeriodo
        Public Property ValorExcesoPotencia As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaActiva
        ''' <summary>
        ''' The terms are flattened into repeated TerminoEnergiaActiva elements. The total after
        ''' them is set independently of the items.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaActiva")>
        Public Property TerminoEnergiaActiva As FacturasFacturaATREnergiaActivaTerminoEnergiaActiva()
        Public Property ImporteTotalEnergiaActiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo
        ''' <summary>
        ''' Both values are always written. Unset values appear as 0.
        ''' </summary>
        Public Property ValorEnergiaActiva As Decimal
        Public Property PrecioEnergia As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaReactiva
        ''' <summary>
        ''' The layout matches the active-energy class: a flattened TerminoEnergiaReactiva list,
        ''' then a separately held total.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaReactiva")>
        Public Property TerminoEnergiaReactiva As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva()
        Public Property ImporteTotalEnergiaReactiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo
        Public Property ValorEnergiaReactiva As Decimal
        Public Property PrecioEnergiaReactiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRImpuestoElectrico
        Public Property BaseImponible As Decimal
        Public Property Coeficiente As Decimal
        ''' <summary>
        ''' XmlSerializer writes Coeficiente only when this flag is True, and sets the flag to True
        ''' when the element is read. XmlIgnore keeps the flag itself out of the XML. Assigning
        ''' Coeficiente without setting this flag drops the value from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property CoeficienteSpecified As Boolean
        Public Property Porcentaje As Decimal
        Public Property Importe As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRAlquileres
        ''' <summary>
        ''' Each daily price becomes a sibling PrecioDiarioAlquiler element.
        ''' ImporteFacturacionAlquileres is written after them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PrecioDiarioAlquiler")>
        Public Property PrecioDiarioAlquiler As FacturasFacturaATRAlquileresPrecioDiarioAlquiler()
        Public Property ImporteFacturacionAlquileres As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRAlquileresPrecioDiarioAlquiler
        Public Property PrecioDia As Decimal
        ''' <summary>
        ''' NumeroDias is a Decimal rather than an integer type, so fractional values serialize as
        ''' given.
        ''' </summary>
        Public Property NumeroDias As Decimal
    End Class
End Namespace
