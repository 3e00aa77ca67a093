' Holds two data shapes that are read and written as XML in the namespace set on each class:
' general data for another kind of invoice (supply address, client, contract code, invoice data
' and a BOE date) and a closing record with totals, currency, dates and bank details. Both classes
' are plain field-backed properties with no logic of their own, and XmlSerializer maps each one to
' an anonymous schema type. Optional value-typed members come with a paired Specified flag, which
' callers must set for the value to appear in the output.
Namespace FacturacionV3
<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
Public Class FacturasOtrasFacturasDatosGeneralesOtrasFacturas

    Private direccionSuministroField As Direccion

    Private clienteField As IdCliente

    ''' <summary>
    ''' Has no Specified partner, so CodContrato is always serialized and is written as 0 when it
    ''' was never assigned.
    ''' </summary>
    Private codContratoField As Long

    Private datosGeneralesFacturaField As TipoDatosGeneralesOtraFactura

    ''' <summary>
    ''' A Date can never be Nothing, so whether FechaBOE is present is tracked separately in
    ''' fechaBOEFieldSpecified.
    ''' </summary>
    Private fechaBOEField As Date

    Private fechaBOEFieldSpecified As Boolean

    Public Property DireccionSuministro() As Direccion
        Get
            Return Me.direccionSuministroField
        End Get
        Set(value As Direccion)
            Me.direccionSuministroField = value
        End Set
    End Property

    Public Property Cliente() As IdCliente
        Get
            Return Me.clienteField
        End Get
        Set(value As IdCliente)
            Me.clienteField = value
        End Set
    End Property

    Public Property CodContrato() As Long
        Get
            Return Me.codContratoField
        End Get
        Set(value As Long)
            Me.codContratoField = value
        End Set
    End Property

    Public Property DatosGeneralesFactura() As TipoDatosGeneralesOtraFactura
        Get
            Return Me.datosGeneralesFacturaField
        End Get
        Set(value As TipoDatosGeneralesOtraFactura)
            Me.datosGeneralesFacturaField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType "date" writes only the calendar part in yyyy-MM-dd form, so any time of day on the
    ''' value is dropped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property FechaBOE() As Date
        Get
            Return Me.fechaBOEField
        End Get
        Set(value As Date)
            Me.fechaBOEField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML, but XmlSerializer still reads it. When it is
    ''' False, FechaBOE is left out on write even if it holds a value. On read, the flag is set to
    ''' True when the element is present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property FechaBOESpecified() As Boolean
        Get
            Return Me.fechaBOEFieldSpecified
        End Get
        Set(value As Boolean)
            Me.fechaBOEFieldSpecified = value
        End Set
    End Property
End Class

<System.SerializableAttribute(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
Public Class FacturasRegistroFin

    ''' <summary>
    ''' ImporteTotal and TotalRecibos have no Specified flag, so they are always emitted and show 0
    ''' unless they are assigned.
    ''' </summary>
    Private importeTotalField As Decimal

    Private saldoTotalFacturacionField As Decimal

    ''' <summary>
    ''' After assigning SaldoTotalFacturacion, set this flag to True. Otherwise the balance is
    ''' omitted, and a left-out balance looks the same as a missing one to the reader.
    ''' </summary>
    Private saldoTotalFacturacionFieldSpecified As Boolean

    Private totalRecibosField As Decimal

    Private tipoMonedaField As TipoMoneda

    Private fechaValorField As Date

    ''' <summary>
    ''' FechaLimitePago and FechaValor have no flag, so an unassigned date is still written, as the
    ''' minimum Date value 0001-01-01.
    ''' </summary>
    Private fechaLimitePagoField As Date

    ''' <summary>
    ''' IBAN and IdRemesa are strings, so XmlSerializer omits their elements entirely when they are
    ''' Nothing rather than writing empty ones.
    ''' </summary>
    Private iBANField As String

    Private idRemesaField As String

    Public Property ImporteTotal() As Decimal
        Get
            Return Me.importeTotalField
        End Get
        Set(value As Decimal)
            Me.importeTotalField = value
        End Set
    End Property

    Public Property SaldoTotalFacturacion() As Decimal
        Get
            Return Me.saldoTotalFacturacionField
        End Get
        Set(value As Decimal)
            Me.saldoTotalFacturacionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property SaldoTotalFacturacionSpecified() As Boolean
        Get
            Return Me.saldoTotalFacturacionFieldSpecified
        End Get
        Set(value As Boolean)
            Me.saldoTotalFacturacionFieldSpecified = value
        End Set
    End Property

    Public Property TotalRecibos() As Decimal
        Get
            Return Me.totalRecibosField
        End Get
        Set(value As Decimal)
            Me.totalRecibosField = value
        End Set
    End Property

    Public Property TipoMoneda() As TipoMoneda
        Get
            Return Me.tipoMonedaField
        End Get
        Set(value As TipoMoneda)
            Me.tipoMonedaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property FechaValor() As Date
        Get
            Return Me.fechaValorField
        End Get
        Set(value As Date)
            Me.fechaValorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property FechaLimitePago() As Date
        Get
            Return Me.fechaLimitePagoField
        End Get
        Set(value As Date)
            Me.fechaLimitePagoField = value
        End Set
    End Property

    Public Property IBAN() As String
        Get
            Return Me.iBANField
        End Get
        Set(value As String)
            Me.iBANField = value
        End Set
    End Property

    Public Property IdRemesa() As String
        Get
            Return Me.idRemesaField
        End Get
        Set(value As String)
            Me.idRemesaField = value
        End Set
    End Property

End Class
End Namespace
