' Defines XML-serializable data classes for parts of an invoice document: reactive and capacitive
' energy terms, self-consumption data with its installations, charge terms, consumer information
' and other invoices. Each class is a set of properties over private fields with no logic of its
' own. XmlSerializer reads and writes them, and the attributes set element names, flatten repeated
' items and format dates. The classes nest by reference: FacturasFacturaATRAutoconsumo holds
' DatosCAUF1 entries, each DatosCAUF1 holds InstalacionGenAutoconsumoF1 entries, and each
' date-bounded term class holds a sequence of Periodo items. Every class declares the same XML
' namespace, so elements bind only when the document uses that namespace.
Imports System.Xml.Serialization

Namespace FacturacionV3
    ''' <summary>
    ''' Date-bounded term that owns a set of Periodo items. AnonymousType:=True makes the type
    ''' anonymous in the schema, so it is written inline under whichever element refers to it, and
    ''' that element's name comes from the referring property, not from this class name.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva
        Inherits System.Object


        ''' <summary>
        ''' Starts at DateTime.MinValue. Nothing here checks that FechaDesde is not after
        ''' FechaHasta.
        ''' </summary>
        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' Stays Nothing until assigned. When it is Nothing the serializer writes no Periodo
        ''' element.
        ''' </summary>
        Private periodoField() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo

        ''' <summary>
        ''' DataType "date" writes only the calendar day, so any time of day is dropped on output
        ''' and the value reads back at midnight. There is no Specified companion, so the element is
        ''' always written, even when the property was never set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property

        ''' <summary>
        ''' Flattened array: each item becomes its own Periodo element directly inside the parent,
        ''' with no wrapper element. For example, a three-item array gives three sibling Periodo
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo())
                Me.periodoField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Same shape as the reactive term class but with its own Periodo item type. A change to one of
    ''' these classes does not carry over to the other.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitiva
        Inherits System.Object

        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' Replacing or growing this array means assigning a new array through the Periodo setter.
        ''' The serializer does the same when it reads.
        ''' </summary>
        Private periodoField() As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo


        ''' <summary>
        ''' Written as a day-only date, with the same always-present behaviour as the other
        ''' FechaDesde properties.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property


        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property


        ''' <summary>
        ''' Items are written as repeated Periodo siblings. The item type differs from the reactive
        ''' class's, so the two cannot share arrays.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo())
                Me.periodoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups three single energy blocks with a repeated list of DatosCAU entries. Each block is a
    ''' reference that stays Nothing until set, and a block that is Nothing is left out of the
    ''' output.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasFacturaATRAutoconsumo
        Inherits System.Object

        ''' <summary>
        ''' Only one EnergiaNetaGen object is held here, while InstalacionGenAutoconsumoF1 holds an
        ''' array of the same type.
        ''' </summary>
        Private energiaNetaGenField As EnergiaNetaGen

        Private energiaAutoconsumidaField As EnergiaAutoconsumida

        Private energiaExcedentariaField As EnergiaExcedentaria

        Private datosCAUField() As DatosCAUF1

        ''' <summary>
        ''' The attribute fixes the element name to EnergiaNetaGen, so renaming the property would
        ''' not change the XML. Here that name matches the default.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("EnergiaNetaGen")> _
        Public Property EnergiaNetaGen() As EnergiaNetaGen
            Get
                Return Me.energiaNetaGenField
            End Get
            Set(ByVal value As EnergiaNetaGen)
                Me.energiaNetaGenField = value
            End Set
        End Property


        ''' <summary>
        ''' Pins the element name in the same way as EnergiaNetaGen above.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("EnergiaAutoconsumida")> _
        Public Property EnergiaAutoconsumida() As EnergiaAutoconsumida
            Get
                Return Me.energiaAutoconsumidaField
            End Get
            Set(ByVal value As EnergiaAutoconsumida)
                Me.energiaAutoconsumidaField = value
            End Set
        End Property


        ''' <summary>
        ''' Pins the element name in the same way, keeping the XML stable if the property is
        ''' renamed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("EnergiaExcedentaria")> _
        Public Property EnergiaExcedentaria() As EnergiaExcedentaria
            Get
                Return Me.energiaExcedentariaField
            End Get
            Set(ByVal value As EnergiaExcedentaria)
                Me.energiaExcedentariaField = value
            End Set
        End Property


        ''' <summary>
        ''' Each DatosCAUF1 item becomes a separate DatosCAU element inside this element, with no
        ''' wrapper. An array that is Nothing produces no DatosCAU element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("DatosCAU")> _
        Public Property DatosCAU() As DatosCAUF1()
            Get
                Return Me.datosCAUField
            End Get
            Set(ByVal value As DatosCAUF1())
                Me.datosCAUField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Date-bounded term whose periods are held in a List rather than an array, so callers can Add
    ''' items instead of rebuilding an array.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class TerminoEnergiaNetaGen
        Inherits System.Object

        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' The field has no initializer, so code must assign a new List before calling Add on
        ''' Periodo, or it will hit a null reference.
        ''' </summary>
        Private periodoField As List(Of TerminoEnergiaNetaGenPeriodo)

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property


        ''' <summary>
        ''' The list's items are written as repeated Periodo siblings, the same layout the
        ''' array-based term classes use.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As List(Of TerminoEnergiaNetaGenPeriodo)
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As List(Of TerminoEnergiaNetaGenPeriodo))
                Me.periodoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout as TerminoEnergiaNetaGen, with its own Periodo item type.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class TerminoEnergiaAutoconsumida
        Inherits System.Object

        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' Nothing until assigned, like the other List fields. Create it before adding items.
        ''' </summary>
        Private periodoField As List(Of TerminoEnergiaAutoconsumidaPeriodo)

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property


        ''' <summary>
        ''' Flattened list: one Periodo element per item, with no wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As List(Of TerminoEnergiaAutoconsumidaPeriodo)
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As List(Of TerminoEnergiaAutoconsumidaPeriodo))
                Me.periodoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout as the other List-based term classes, with its own Periodo item type.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class TerminoEnergiaExcedentaria
        Inherits System.Object

        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' Must be assigned a List before code adds to it. When it is Nothing, no Periodo element
        ''' is written.
        ''' </summary>
        Private periodoField As List(Of TerminoEnergiaExcedentariaPeriodo)

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property

        ''' <summary>
        ''' One Periodo element per list entry, written in list order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As List(Of TerminoEnergiaExcedentariaPeriodo)
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As List(Of TerminoEnergiaExcedentariaPeriodo))
                Me.periodoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' CAU, Colectivo and EsquemaMedida have no XmlElement attribute, so their element names
    ''' default to the property names. Renaming one of these properties changes the XML it reads and
    ''' writes.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class DatosCAUF1
        Inherits System.Object

        ''' <summary>
        ''' A Nothing string is left out of the output instead of being written as an empty element.
        ''' </summary>
        Private cauField As String

        Private colectivoField As Indicativo

        Private esquemaMedidaField As EsquemaMedida

        ''' <summary>
        ''' Holds the installations under this entry. Each item in the array is written as one
        ''' InstalacionGenAutoconsumo element.
        ''' </summary>
        Private instalacionGenAutoconsumoField() As InstalacionGenAutoconsumoF1
        Public Property CAU() As String
            Get
                Return Me.cauField
            End Get
            Set(ByVal value As String)
                Me.cauField = value
            End Set
        End Property
        Public Property Colectivo() As Indicativo
            Get
                Return Me.colectivoField
            End Get
            Set(ByVal value As Indicativo)
                Me.colectivoField = value
            End Set
        End Property
        Public Property EsquemaMedida() As EsquemaMedida
            Get
                Return Me.esquemaMedidaField
            End Get
            Set(ByVal value As EsquemaMedida)
                Me.esquemaMedidaField = value
            End Set
        End Property

        ''' <summary>
        ''' Flattened: there is no wrapper around the InstalacionGenAutoconsumo elements, and they
        ''' repeat directly inside DatosCAU.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("InstalacionGenAutoconsumo")> _
        Public Property InstalacionGenAutoconsumo() As InstalacionGenAutoconsumoF1()
            Get
                Return Me.instalacionGenAutoconsumoField
            End Get
            Set(ByVal value As InstalacionGenAutoconsumoF1())
                Me.instalacionGenAutoconsumoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One installation within a DatosCAU entry. It carries a string identifier, two typed values
    ''' and its own repeated net-generation blocks.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class InstalacionGenAutoconsumoF1
        Inherits System.Object

        ''' <summary>
        ''' Element name defaults to CIL. A Nothing value is left out of the output.
        ''' </summary>
        Private cilField As String

        Private tipoInstalacionField As TipoInstalacion

        Private exentoCargosField As Indicativo

        ''' <summary>
        ''' Unlike FacturasFacturaATRAutoconsumo, which holds a single EnergiaNetaGen, this holds an
        ''' array of them.
        ''' </summary>
        Private energiaNetaGenField() As EnergiaNetaGen


        Public Property CIL() As String
            Get
                Return Me.cilField
            End Get
            Set(ByVal value As String)
                Me.cilField = value
            End Set
        End Property


        Public Property TipoInstalacion() As TipoInstalacion
            Get
                Return Me.tipoInstalacionField
            End Get
            Set(ByVal value As TipoInstalacion)
                Me.tipoInstalacionField = value
            End Set
        End Property


        Public Property ExentoCargos() As Indicativo
            Get
                Return Me.exentoCargosField
            End Get
            Set(ByVal value As Indicativo)
                Me.exentoCargosField = value
            End Set
        End Property


        ''' <summary>
        ''' Each EnergiaNetaGen in the array is written as its own sibling element under the
        ''' installation, with no wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("EnergiaNetaGen")> _
        Public Property EnergiaNetaGen() As EnergiaNetaGen()
            Get
                Return Me.energiaNetaGenField
            End Get
            Set(ByVal value As EnergiaNetaGen())
                Me.energiaNetaGenField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Date-bounded charge term holding an array of its own Periodo type, with the same layout as
    ''' the energy term classes above.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasFacturaATRCargosCargoTerminoCargo
        Inherits System.Object

        Private fechaDesdeField As System.DateTime

        Private fechaHastaField As System.DateTime

        ''' <summary>
        ''' Stays Nothing until assigned. Growing it means assigning a new array through the Periodo
        ''' setter.
        ''' </summary>
        Private periodoField() As FacturasFacturaATRCargosCargoTerminoCargoPeriodo


        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaDesde() As System.DateTime
            Get
                Return Me.fechaDesdeField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaDesdeField = value
            End Set
        End Property


        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaHasta() As System.DateTime
            Get
                Return Me.fechaHastaField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaHastaField = value
            End Set
        End Property


        ''' <summary>
        ''' Items are written as repeated Periodo siblings directly inside this element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As FacturasFacturaATRCargosCargoTerminoCargoPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As FacturasFacturaATRCargosCargoTerminoCargoPeriodo())
                Me.periodoField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Consumer information block: an optional start date, a set of periods and one decimal value.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasFacturaATRInformacionAlConsumidor
        Inherits System.Object

        ''' <summary>
        ''' Written only when FechaInicioAnioMovilSpecified is True, so setting this date alone does
        ''' not put it in the output.
        ''' </summary>
        Private fechaInicioAnioMovilField As System.DateTime

        ''' <summary>
        ''' The serializer sets this flag to True when it reads a FechaInicioAnioMovil element, and
        ''' leaves it False when the element is absent.
        ''' </summary>
        Private fechaInicioAnioMovilFieldSpecified As Boolean

        Private periodoField() As FacturasFacturaATRInformacionAlConsumidorPeriodo

        ''' <summary>
        ''' A Decimal value type with no Specified companion, so it is always written, as 0 when
        ''' never set.
        ''' </summary>
        Private valorEnergiaMediaCPField As Decimal


        ''' <summary>
        ''' Day-only date, like the other date elements. Unlike them, it can be left out of the
        ''' output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property FechaInicioAnioMovil() As System.DateTime
            Get
                Return Me.fechaInicioAnioMovilField
            End Get
            Set(ByVal value As System.DateTime)
                Me.fechaInicioAnioMovilField = value
            End Set
        End Property


        ''' <summary>
        ''' XmlIgnore keeps the flag from becoming an element itself. The serializer still uses it,
        ''' by its Specified name, to decide whether FechaInicioAnioMovil is written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property FechaInicioAnioMovilSpecified() As Boolean
            Get
                Return Me.fechaInicioAnioMovilFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.fechaInicioAnioMovilFieldSpecified = value
            End Set
        End Property


        ''' <summary>
        ''' Flattened array of Periodo elements. An array that is Nothing writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")> _
        Public Property Periodo() As FacturasFacturaATRInformacionAlConsumidorPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set(ByVal value As FacturasFacturaATRInformacionAlConsumidorPeriodo())
                Me.periodoField = value
            End Set
        End Property


        ''' <summary>
        ''' Element name defaults to the property name, so renaming the property changes the XML.
        ''' </summary>
        Public Property ValorEnergiaMediaCP() As Decimal
            Get
                Return Me.valorEnergiaMediaCPField
            End Get
            Set(ByVal value As Decimal)
                Me.valorEnergiaMediaCPField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' An invoice entry other than the energy invoice: general data, repercutible concepts and two
    ''' tax blocks.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")> _
    Public Class FacturasOtrasFacturas
        Inherits System.Object

        ''' <summary>
        ''' A single reference. When it is Nothing, the DatosGeneralesOtrasFacturas element is left
        ''' out.
        ''' </summary>
        Private datosGeneralesOtrasFacturasField As FacturasOtrasFacturasDatosGeneralesOtrasFacturas

        ''' <summary>
        ''' One ConceptoRepercutible element is written per array item.
        ''' </summary>
        Private conceptoRepercutibleField() As ConceptoRepercutibleFact

        ''' <summary>
        ''' IVA and IVAReducido share the TipoIVAIGIC type and are told apart only by element name,
        ''' so swapping the properties swaps the tax blocks in the XML.
        ''' </summary>
        Private iVAField As TipoIVAIGIC

        Private iVAReducidoField As TipoIVAIGIC

        Public Property DatosGeneralesOtrasFacturas() As FacturasOtrasFacturasDatosGeneralesOtrasFacturas
            Get
                Return Me.datosGeneralesOtrasFacturasField
            End Get
            Set(ByVal value As FacturasOtrasFacturasDatosGeneralesOtrasFacturas)
                Me.datosGeneralesOtrasFacturasField = value
            End Set
        End Property


        ''' <summary>
        ''' The element name is set to the singular form, and items repeat with no wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ConceptoRepercutible")> _
        Public Property ConceptoRepercutible() As ConceptoRepercutibleFact()
            Get
                Return Me.conceptoRepercutibleField
            End Get
            Set(ByVal value As ConceptoRepercutibleFact())
                Me.conceptoRepercutibleField = value
            End Set
        End Property

        ''' <summary>
        ''' Element name defaults to IVA.
        ''' </summary>
        Public Property IVA() As TipoIVAIGIC
            Get
                Return Me.iVAField
            End Get
            Set(ByVal value As TipoIVAIGIC)
                Me.iVAField = value
            End Set
        End Property

        ''' <summary>
        ''' Element name defaults to IVAReducido. A Nothing value is left out of the output.
        ''' </summary>
        Public Property IVAReducido() As TipoIVAIGIC
            Get
                Return Me.iVAReducidoField
            End Get
            Set(ByVal value As TipoIVAIGIC)
                Me.iVAReducidoField = value
            End Set
        End Property
    End Class

End Namespace
