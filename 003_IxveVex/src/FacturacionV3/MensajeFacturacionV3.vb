' CNMC invoice-file (F1) schema classes, namespace http://localhost/elegibilidad, as xsd.exe writes them; only the types the existing pieces of this namespace refer to.

Namespace FacturacionV3

    ''' <summary>
    ''' XmlRoot makes this the document element in the shared namespace. IsNullable False means the
    ''' root is never written as an xsi:nil element. Deserializing a document with a different top
    ''' element or namespace throws InvalidOperationException.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://localhost/elegibilidad", IsNullable:=False)>
    Public Class MensajeFacturacion
        ''' <summary>
        ''' Emitted first because XmlSerializer follows property declaration order. A Nothing value
        ''' writes no element, and an absent element leaves the property Nothing after reading.
        ''' </summary>
        Public Property Cabecera As Cabecera
        ''' <summary>
        ''' Follows Cabecera in the output. When left Nothing it is omitted, so code reading a
        ''' deserialized message must check it before walking into the invoices.
        ''' </summary>
        Public Property Facturas As Facturas
    End Class

    ''' <summary>
    ''' A named type, reusable by any element of this type in the namespace. Each Decimal is always
    ''' written and reads as 0 when absent, so a missing tax line and a zero tax line look the same
    ''' once loaded.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TipoIVAIGIC
        Public Property BaseImponible As Decimal
        Public Property Porcentaje As Decimal
        ''' <summary>
        ''' No code here derives Importe from the other two; the values are kept as assigned. Scale
        ''' is preserved on output, so 4.2D is written as 4.2 and 4.20D as 4.20, in invariant
        ''' culture.
        ''' </summary>
        Public Property Importe As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TipoLimiteIntervaloLectura
        ''' <summary>
        ''' Written as a full xs:dateTime because no DataType narrows it. A Utc value gets a
        ''' trailing Z, a Local value gets the machine offset, and an Unspecified value gets no
        ''' offset.
        ''' </summary>
        Public Property FechaHora As Date
        ''' <summary>
        ''' Cannot be Nothing; when unset it holds Item10 and is written as 10.
        ''' </summary>
        Public Property Procedencia As Procedencia
        ''' <summary>
        ''' The reading is stored as Decimal, so fractional values keep their exact digits and
        ''' scale.
        ''' </summary>
        Public Property Lectura As Decimal
    End Class

    ''' <summary>
    ''' Two optional strings: Nothing omits the element, and an empty string writes an empty one.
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
        ''' <summary>
        ''' Free text, so no code list restricts it on read.
        ''' </summary>
        Public Property CodPM As String
        ''' <summary>
        ''' Each ModeloAparato item is written as a sibling element inside MedidaFact with no list
        ''' wrapper, in array order. On read they are collected back into the array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ModeloAparato")>
        Public Property ModeloAparato As MedidaFactModeloAparato()
    End Class

    ''' <summary>
    ''' Anonymous, so the schema declares it inline under its parent element and no other element
    ''' can name it as its type.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFactModeloAparatoIntegradorAjuste
        ''' <summary>
        ''' Non-nullable enum: an adjustment whose motive was never set still goes out as 01, the
        ''' first member.
        ''' </summary>
        Public Property CodigoMotivoAjuste As TipoMotivoAjuste
        ''' <summary>
        ''' Signed Decimal; negative adjustments are written with a minus sign and nothing bounds
        ''' the value.
        ''' </summary>
        Public Property AjustePorIntegrador As Decimal
        Public Property Comentarios As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class MedidaFactModeloAparatoIntegradorAnomalia
        ''' <summary>
        ''' Typed by AnomaliaMedida, so only the codes listed in that enum are accepted; an unset
        ''' value is written as 01.
        ''' </summary>
        Public Property TipoAnomalia As AnomaliaMedida
        ''' <summary>
        ''' Optional free text; Nothing drops the element.
        ''' </summary>
        Public Property Comentarios As String
    End Class

    ''' <summary>
    ''' A start and end pair stored as date-only values, with no check that the start precedes the
    ''' end.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRDatosGeneralesFacturaATRDatosFacturaATRPeriodoCCH
        ''' <summary>
        ''' DataType date writes just the calendar date, so any time of day is lost: 18:30 on write
        ''' reads back as 00:00.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaDesdeCCH As Date
        ''' <summary>
        ''' Being a non-nullable Date, an unset end date is written as DateTime.MinValue's date
        ''' rather than left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaHastaCCH As Date
    End Class

    ''' <summary>
    ''' The excess periods and their total are independent fields; nothing here recomputes
    ''' ImporteTotalExcesos from Periodo.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRExcesoPotencia
        ''' <summary>
        ''' One Periodo element per array item, placed directly inside this element in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>
        Public Property Periodo As FacturasFacturaATRExcesoPotenciaPeriodo()
        Public Property ImporteTotalExcesos As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRExcesoPotenciaPeriodo
        ''' <summary>
        ''' Carries only a value; the array position alone links it to its period.
        ''' </summary>
        Public Property ValorExcesoPotencia As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaActiva
        ''' <summary>
        ''' Active energy terms appear as repeated TerminoEnergiaActiva elements with no wrapper; a
        ''' Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaActiva")>
        Public Property TerminoEnergiaActiva As FacturasFacturaATREnergiaActivaTerminoEnergiaActiva()
        ''' <summary>
        ''' Always written; keeping it equal to what the terms imply is up to the code that fills
        ''' the object.
        ''' </summary>
        Public Property ImporteTotalEnergiaActiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo
        ''' <summary>
        ''' Energy value and unit price per period; their product is neither stored nor computed
        ''' here.
        ''' </summary>
        Public Property ValorEnergiaActiva As Decimal
        Public Property PrecioEnergia As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaReactiva
        ''' <summary>
        ''' Reactive energy terms are repeated TerminoEnergiaReactiva elements inside this block.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaReactiva")>
        Public Property TerminoEnergiaReactiva As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva()
        Public Property ImporteTotalEnergiaReactiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo
        ''' <summary>
        ''' The same value-and-price layout as the active energy period, under reactive-specific
        ''' element names.
        ''' </summary>
        Public Property ValorEnergiaReactiva As Decimal
        Public Property PrecioEnergiaReactiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRImpuestoElectrico
        ''' <summary>
        ''' BaseImponible, Porcentaje and Importe are always written; Coeficiente alone is
        ''' controlled by a Specified flag.
        ''' </summary>
        Public Property BaseImponible As Decimal
        Public Property Coeficiente As Decimal
        ''' <summary>
        ''' XmlSerializer writes Coeficiente only when CoeficienteSpecified is True, and sets the
        ''' flag to True when it reads the element. Assigning Coeficiente without raising the flag
        ''' writes nothing for it. XmlIgnore keeps the flag out of the XML.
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
        ''' Daily rental prices are repeated PrecioDiarioAlquiler elements, one per item.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PrecioDiarioAlquiler")>
        Public Property PrecioDiarioAlquiler As FacturasFacturaATRAlquileresPrecioDiarioAlquiler()
        Public Property ImporteFacturacionAlquileres As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRAlquileresPrecioDiarioAlquiler
        ''' <summary>
        ''' The price per day and the day count are separate Decimals and no rental amount is
        ''' computed from them; NumeroDias may be fractional.
        ''' </summary>
        Public Property PrecioDia As Decimal
        Public Property NumeroDias As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaCapacitiva
        ''' <summary>
        ''' Capacitive energy terms are repeated elements, with ImporteTotalEnergiaCapacitiva
        ''' written after them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaCapacitiva")>
        Public Property TerminoEnergiaCapacitiva As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitiva()
        Public Property ImporteTotalEnergiaCapacitiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo
        ''' <summary>
        ''' A value-and-price pair with the same no-derivation rule as the other energy periods.
        ''' </summary>
        Public Property ValorEnergiaCapacitiva As Decimal
        Public Property PrecioEnergiaCapacitiva As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRCargos
        ''' <summary>
        ''' Each Cargo is a repeated element holding its type, its terms and its own subtotal.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Cargo")>
        Public Property Cargo As FacturasFacturaATRCargosCargo()
        Public Property TotalImporteCargos As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRCargosCargo
        ''' <summary>
        ''' A string, not an enum, so any charge type text is accepted on read.
        ''' </summary>
        Public Property TipoCargo As String
        ''' <summary>
        ''' The terms of one charge, repeated as TerminoCargo elements inside that Cargo.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoCargo")>
        Public Property TerminoCargo As FacturasFacturaATRCargosCargoTerminoCargo()
        ''' <summary>
        ''' A per-charge subtotal stored beside the terms and independent of TotalImporteCargos in
        ''' the parent.
        ''' </summary>
        Public Property TotalImporteTipoCargo As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRCargosCargoTerminoCargoPeriodo
        ''' <summary>
        ''' Charge value and price per period, kept as given.
        ''' </summary>
        Public Property ValorCargo As Decimal
        Public Property PrecioCargo As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATRInformacionAlConsumidorPeriodo
        ''' <summary>
        ''' Two separate Decimals, both always written; neither derives the other.
        ''' </summary>
        Public Property ValorEnergiaAnual As Decimal
        Public Property ValorEnergiaMedia As Decimal
    End Class

    ''' <summary>
    ''' A named, non-anonymous type: any element declared with this type name maps here. It holds
    ''' repeated net-generation terms followed by their total.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class EnergiaNetaGen
        ''' <summary>
        ''' Each item becomes one TerminoEnergiaNetaGen element, and the item type has the same name
        ''' as the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaNetaGen")>
        Public Property TerminoEnergiaNetaGen As TerminoEnergiaNetaGen()
        ''' <summary>
        ''' A stored total that nothing here sums from the terms, written after them.
        ''' </summary>
        Public Property ValorTotalEnergiaNetaGen As Decimal
    End Class

    ''' <summary>
    ''' A named type for self-consumed energy, with repeated terms and then a total.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class EnergiaAutoconsumida
        ''' <summary>
        ''' Each item is written as its own TerminoEnergiaAutoconsumida element, with no wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaAutoconsumida")>
        Public Property TerminoEnergiaAutoconsumida As TerminoEnergiaAutoconsumida()
        ''' <summary>
        ''' Kept independently of the terms; it is always written, as 0 if never set.
        ''' </summary>
        Public Property ValorTotalEnergiaAutoconsumida As Decimal
    End Class

    ''' <summary>
    ''' A named type for surplus energy, with repeated terms and then a total.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class EnergiaExcedentaria
        ''' <summary>
        ''' Repeated TerminoEnergiaExcedentaria elements, one per array item, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("TerminoEnergiaExcedentaria")>
        Public Property TerminoEnergiaExcedentaria As TerminoEnergiaExcedentaria()
        ''' <summary>
        ''' A separate total, always written because it is a non-nullable Decimal.
        ''' </summary>
        Public Property ValorTotalEnergiaExcedentaria As Decimal
    End Class

    ''' <summary>
    ''' A named period type holding only a value. Which period it belongs to comes solely from its
    ''' place in the containing array.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TerminoEnergiaNetaGenPeriodo
        Public Property ValorEnergiaNetaGen As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TerminoEnergiaAutoconsumidaPeriodo
        ''' <summary>
        ''' Same pattern: one value per period, with position as the only link to the period.
        ''' </summary>
        Public Property ValorEnergiaAutoconsumida As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class TerminoEnergiaExcedentariaPeriodo
        ''' <summary>
        ''' Same pattern for surplus energy; an unset value is written as 0.
        ''' </summary>
        Public Property ValorEnergiaExcedentaria As Decimal
    End Class

    ''' <summary>
    ''' Declares no members of its own, so it serializes exactly the FacturasFacturaATR content
    ''' under the type name Factura. When used where the base type is declared, XmlSerializer needs
    ''' the subclass registered through XmlInclude or extra types, or it throws.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Class Factura
        Inherits FacturasFacturaATR
    End Class

    ''' <summary>
    ''' Identifiers cannot start with a digit, so each member carries an Item prefix and XmlEnum
    ''' gives the real text. Item001 is written as 001, and a document containing 1 instead of 001
    ''' fails to deserialize.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TarifaATRFact
        <System.Xml.Serialization.XmlEnumAttribute("001")>
        Item001
        <System.Xml.Serialization.XmlEnumAttribute("002")>
        Item002
        <System.Xml.Serialization.XmlEnumAttribute("003")>
        Item003
        <System.Xml.Serialization.XmlEnumAttribute("004")>
        Item004
        <System.Xml.Serialization.XmlEnumAttribute("005")>
        Item005
        <System.Xml.Serialization.XmlEnumAttribute("006")>
        Item006
        <System.Xml.Serialization.XmlEnumAttribute("007")>
        Item007
        <System.Xml.Serialization.XmlEnumAttribute("008")>
        Item008
        ''' <summary>
        ''' The list goes straight from 008 to 011, so the texts 009 and 010 are rejected.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("011")>
        Item011
        <System.Xml.Serialization.XmlEnumAttribute("012")>
        Item012
        <System.Xml.Serialization.XmlEnumAttribute("013")>
        Item013
        <System.Xml.Serialization.XmlEnumAttribute("014")>
        Item014
        <System.Xml.Serialization.XmlEnumAttribute("015")>
        Item015
        <System.Xml.Serialization.XmlEnumAttribute("016")>
        Item016
        <System.Xml.Serialization.XmlEnumAttribute("017")>
        Item017
        <System.Xml.Serialization.XmlEnumAttribute("018")>
        Item018
        <System.Xml.Serialization.XmlEnumAttribute("019")>
        Item019
        <System.Xml.Serialization.XmlEnumAttribute("020")>
        Item020
        <System.Xml.Serialization.XmlEnumAttribute("021")>
        Item021
        <System.Xml.Serialization.XmlEnumAttribute("022")>
        Item022
        <System.Xml.Serialization.XmlEnumAttribute("023")>
        Item023
        <System.Xml.Serialization.XmlEnumAttribute("024")>
        Item024
        <System.Xml.Serialization.XmlEnumAttribute("025")>
        Item025
    End Enum

    ''' <summary>
    ''' Member names are used as the XML text directly, and matching on read is case-sensitive.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoAclaradorFinca
        BI
        KM
        NO
        PC
        PR
        SN
    End Enum

    ''' <summary>
    ''' Names are written verbatim and numbered by position; inserting a member mid-list changes the
    ''' underlying value of every member after it.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoAparato
        BP
        CA
        CC
        CG
        CO
        CR
        CT
        IH
        IP
        MO
        P
        RG
        RT
        TA
        TC
        TI
        TP
        TT
        TG
    End Enum

    ''' <summary>
    ''' Some codes end in a letter; XmlEnum maps Item2B to the text 2B, and only the listed strings
    ''' are accepted.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoAutoconsumo
        <System.Xml.Serialization.XmlEnumAttribute("00")>
        Item00
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("2A")>
        Item2A
        <System.Xml.Serialization.XmlEnumAttribute("2B")>
        Item2B
        <System.Xml.Serialization.XmlEnumAttribute("2G")>
        Item2G
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("12")>
        Item12
        <System.Xml.Serialization.XmlEnumAttribute("21")>
        Item21
        <System.Xml.Serialization.XmlEnumAttribute("22")>
        Item22
        <System.Xml.Serialization.XmlEnumAttribute("23")>
        Item23
        <System.Xml.Serialization.XmlEnumAttribute("24")>
        Item24
        <System.Xml.Serialization.XmlEnumAttribute("25")>
        Item25
        <System.Xml.Serialization.XmlEnumAttribute("26")>
        Item26
        <System.Xml.Serialization.XmlEnumAttribute("27")>
        Item27
        <System.Xml.Serialization.XmlEnumAttribute("31")>
        Item31
        <System.Xml.Serialization.XmlEnumAttribute("32")>
        Item32
        <System.Xml.Serialization.XmlEnumAttribute("33")>
        Item33
        <System.Xml.Serialization.XmlEnumAttribute("41")>
        Item41
        <System.Xml.Serialization.XmlEnumAttribute("42")>
        Item42
        <System.Xml.Serialization.XmlEnumAttribute("43")>
        Item43
        <System.Xml.Serialization.XmlEnumAttribute("51")>
        Item51
        <System.Xml.Serialization.XmlEnumAttribute("52")>
        Item52
        <System.Xml.Serialization.XmlEnumAttribute("53")>
        Item53
        <System.Xml.Serialization.XmlEnumAttribute("61")>
        Item61
        <System.Xml.Serialization.XmlEnumAttribute("62")>
        Item62
        <System.Xml.Serialization.XmlEnumAttribute("63")>
        Item63
        <System.Xml.Serialization.XmlEnumAttribute("64")>
        Item64
        <System.Xml.Serialization.XmlEnumAttribute("71")>
        Item71
        <System.Xml.Serialization.XmlEnumAttribute("72")>
        Item72
        <System.Xml.Serialization.XmlEnumAttribute("73")>
        Item73
        <System.Xml.Serialization.XmlEnumAttribute("74")>
        Item74
    End Enum

    ''' <summary>
    ''' Codes form groups by tens with gaps, for example 23 to 29 are absent; any unlisted code
    ''' fails on read.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoCodigoPeriodoDH
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        <System.Xml.Serialization.XmlEnumAttribute("21")>
        Item21
        <System.Xml.Serialization.XmlEnumAttribute("22")>
        Item22
        <System.Xml.Serialization.XmlEnumAttribute("30")>
        Item30
        <System.Xml.Serialization.XmlEnumAttribute("31")>
        Item31
        <System.Xml.Serialization.XmlEnumAttribute("32")>
        Item32
        <System.Xml.Serialization.XmlEnumAttribute("33")>
        Item33
        <System.Xml.Serialization.XmlEnumAttribute("40")>
        Item40
        <System.Xml.Serialization.XmlEnumAttribute("41")>
        Item41
        <System.Xml.Serialization.XmlEnumAttribute("42")>
        Item42
        <System.Xml.Serialization.XmlEnumAttribute("43")>
        Item43
        <System.Xml.Serialization.XmlEnumAttribute("60")>
        Item60
        <System.Xml.Serialization.XmlEnumAttribute("61")>
        Item61
        <System.Xml.Serialization.XmlEnumAttribute("62")>
        Item62
        <System.Xml.Serialization.XmlEnumAttribute("63")>
        Item63
        <System.Xml.Serialization.XmlEnumAttribute("64")>
        Item64
        <System.Xml.Serialization.XmlEnumAttribute("65")>
        Item65
        <System.Xml.Serialization.XmlEnumAttribute("66")>
        Item66
        <System.Xml.Serialization.XmlEnumAttribute("80")>
        Item80
        <System.Xml.Serialization.XmlEnumAttribute("81")>
        Item81
        <System.Xml.Serialization.XmlEnumAttribute("82")>
        Item82
        <System.Xml.Serialization.XmlEnumAttribute("83")>
        Item83
    End Enum

    ''' <summary>
    ''' Only 1, 2, 3, 4, 6 and 8 are mapped; 5 and 7 cannot be read.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoDHEdM
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
        <System.Xml.Serialization.XmlEnumAttribute("3")>
        Item3
        <System.Xml.Serialization.XmlEnumAttribute("4")>
        Item4
        <System.Xml.Serialization.XmlEnumAttribute("6")>
        Item6
        <System.Xml.Serialization.XmlEnumAttribute("8")>
        Item8
    End Enum

    ''' <summary>
    ''' Single-letter names are written as is. An unset property holds the first member, so it is
    ''' written as A.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoFactura
        A
        N
        R
        C
        G
    End Enum

    ''' <summary>
    ''' Two-letter names verbatim; their order decides which member an unset property holds.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoIdentificador
        NI
        NV
        OT
        PS
        NE
    End Enum

    ''' <summary>
    ''' Three codes only, 1 to 3; any other digit is rejected.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoImpositivo
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
        <System.Xml.Serialization.XmlEnumAttribute("3")>
        Item3
    End Enum

    ''' <summary>
    ''' A one-member enum, so properties of this type can only ever produce 02.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoMoneda
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
    End Enum

    ''' <summary>
    ''' Codes 01 to 05 with leading zeros kept; the text 3 does not match 03.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoPM
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
    End Enum

    ''' <summary>
    ''' Two single-letter names, matched exactly and case-sensitively.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoPersona
        F
        J
    End Enum

    ''' <summary>
    ''' Street-type codes written as their member names; renaming or removing one changes the XML
    ''' text accepted.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoVia
        AC
        AD
        AF
        AG
        AL
        AR
        AU
        AV
        BC
        BD
        BL
        BO
        CA
        CF
        CH
        CI
        CJ
        CL
        CM
        CN
        CO
        CR
        CS
        CT
        DI
        ED
        EN
        FC
        FI
        GL
        GR
        LG
        MA
        MU
        MZ
        NU
        OV
        PA
        PB
        PD
        PE
        PI
        PJ
        PL
        PO
        PQ
        PR
        PS
        PT
        PY
        PZ
        RA
        RD
        RS
        SD
        TR
        UR
        VI
        ZN
    End Enum

    ''' <summary>
    ''' Used by TipoLimiteIntervaloLectura.Procedencia; tens up to 60 and then 99, with Item10 as
    ''' the default.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum Procedencia
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        <System.Xml.Serialization.XmlEnumAttribute("30")>
        Item30
        <System.Xml.Serialization.XmlEnumAttribute("40")>
        Item40
        <System.Xml.Serialization.XmlEnumAttribute("50")>
        Item50
        <System.Xml.Serialization.XmlEnumAttribute("60")>
        Item60
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Used for the integrator adjustment motive; 01 to 09 and 99, and nothing else is accepted.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoMotivoAjuste
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Step codes 01 to 13 and then 16; the texts 14 and 15 have no member and fail to deserialize.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum CodigoDePaso
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("12")>
        Item12
        <System.Xml.Serialization.XmlEnumAttribute("13")>
        Item13
        <System.Xml.Serialization.XmlEnumAttribute("16")>
        Item16
    End Enum

    ''' <summary>
    ''' Every name starts with a letter, so no XmlEnum is needed and the name itself is the XML
    ''' text. A3 comes first and is the value of an unset property.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum CodigoDelProceso
        A3
        B1
        C1
        C2
        M1
        F1
        D1
        W1
        Q1
        R1
        E1
        T1
        B2
        P0
    End Enum

    ''' <summary>
    ''' A long code list with many gaps; only the texts listed in the XmlEnum attributes are
    ''' accepted, and the first member, 01, is the default.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ConceptoRepercutible
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("12")>
        Item12
        <System.Xml.Serialization.XmlEnumAttribute("13")>
        Item13
        <System.Xml.Serialization.XmlEnumAttribute("15")>
        Item15
        <System.Xml.Serialization.XmlEnumAttribute("16")>
        Item16
        <System.Xml.Serialization.XmlEnumAttribute("17")>
        Item17
        <System.Xml.Serialization.XmlEnumAttribute("18")>
        Item18
        <System.Xml.Serialization.XmlEnumAttribute("19")>
        Item19
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        ''' <summary>
        ''' After 20 the list jumps to 33 and then to 40, so codes such as 21 or 34 throw on read.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("33")>
        Item33
        <System.Xml.Serialization.XmlEnumAttribute("40")>
        Item40
        <System.Xml.Serialization.XmlEnumAttribute("41")>
        Item41
        <System.Xml.Serialization.XmlEnumAttribute("42")>
        Item42
        <System.Xml.Serialization.XmlEnumAttribute("43")>
        Item43
        <System.Xml.Serialization.XmlEnumAttribute("44")>
        Item44
        <System.Xml.Serialization.XmlEnumAttribute("45")>
        Item45
        <System.Xml.Serialization.XmlEnumAttribute("46")>
        Item46
        <System.Xml.Serialization.XmlEnumAttribute("47")>
        Item47
        <System.Xml.Serialization.XmlEnumAttribute("48")>
        Item48
        <System.Xml.Serialization.XmlEnumAttribute("49")>
        Item49
        <System.Xml.Serialization.XmlEnumAttribute("51")>
        Item51
        <System.Xml.Serialization.XmlEnumAttribute("52")>
        Item52
        <System.Xml.Serialization.XmlEnumAttribute("53")>
        Item53
        <System.Xml.Serialization.XmlEnumAttribute("54")>
        Item54
        <System.Xml.Serialization.XmlEnumAttribute("55")>
        Item55
        <System.Xml.Serialization.XmlEnumAttribute("56")>
        Item56
        ''' <summary>
        ''' The list also skips 57 to 60 and 67 to 70, so those texts are rejected.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("61")>
        Item61
        <System.Xml.Serialization.XmlEnumAttribute("62")>
        Item62
        <System.Xml.Serialization.XmlEnumAttribute("63")>
        Item63
        <System.Xml.Serialization.XmlEnumAttribute("64")>
        Item64
        <System.Xml.Serialization.XmlEnumAttribute("65")>
        Item65
        <System.Xml.Serialization.XmlEnumAttribute("66")>
        Item66
        <System.Xml.Serialization.XmlEnumAttribute("71")>
        Item71
        <System.Xml.Serialization.XmlEnumAttribute("72")>
        Item72
        <System.Xml.Serialization.XmlEnumAttribute("73")>
        Item73
        <System.Xml.Serialization.XmlEnumAttribute("74")>
        Item74
        <System.Xml.Serialization.XmlEnumAttribute("75")>
        Item75
        <System.Xml.Serialization.XmlEnumAttribute("76")>
        Item76
        <System.Xml.Serialization.XmlEnumAttribute("81")>
        Item81
        <System.Xml.Serialization.XmlEnumAttribute("82")>
        Item82
        <System.Xml.Serialization.XmlEnumAttribute("83")>
        Item83
        <System.Xml.Serialization.XmlEnumAttribute("84")>
        Item84
        <System.Xml.Serialization.XmlEnumAttribute("85")>
        Item85
        <System.Xml.Serialization.XmlEnumAttribute("86")>
        Item86
        <System.Xml.Serialization.XmlEnumAttribute("87")>
        Item87
    End Enum

    ''' <summary>
    ''' Three single-letter names written verbatim; an unset property of this type holds the first
    ''' member.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum EsquemaMedida
        A
        B
        C
    End Enum

    ''' <summary>
    ''' Two single-letter names written as is. An unset property holds the first member, so it is
    ''' written as S, not N.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum Indicativo
        S
        N
    End Enum

    ''' <summary>
    ''' Codes 01 to 03, leading zero required.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum IndicativoCurvaCarga
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
    End Enum

    ''' <summary>
    ''' The member names here spell element names rather than codes. With no XmlEnum, each is
    ''' written exactly as its name, and renaming one changes the text.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ItemsChoiceType
        FechaDesde
        FechaHasta
        FechaOperacion
    End Enum

    ''' <summary>
    ''' Names written verbatim. R1 is also a member of CodigoDelProceso, but the two enums are
    ''' distinct types, so the values never mix.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MagnitudMedida
        AE
        R1
        R2
        R3
        R4
        PM
        EP
    End Enum

    ''' <summary>
    ''' Only 1 and 2 are mapped; an unset value is written as 1.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ModoControlPotencia
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
    End Enum

    ''' <summary>
    ''' A contiguous range from 01 to 11, each two digits with a leading zero.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MotivoFacturacion
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
    End Enum

    ''' <summary>
    ''' Two codes, 01 and 02; the default is 01.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoCUPS
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
    End Enum

    ''' <summary>
    ''' Codes 01 to 03; anything else fails to deserialize.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoInstalacion
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
    End Enum

    ''' <summary>
    ''' Only 00, 10, 11 and 20 are mapped. Item00 is first, so an unset property is written as 00.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoSubseccion
        <System.Xml.Serialization.XmlEnumAttribute("00")>
        Item00
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
    End Enum

    ''' <summary>
    ''' Backs MedidaFactModeloAparatoIntegradorAnomalia.TipoAnomalia. Only 01 to 05 and 99 are
    ''' accepted, and an unset anomaly is written as 01.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum AnomaliaMedida
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum
End Namespace
