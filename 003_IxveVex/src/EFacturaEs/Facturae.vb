' Facturae 3.2.1 electronic-invoice schema classes (namespace http://www.facturae.es/Facturae/2014/v3.2.1/Facturae; child elements unqualified), as xsd.exe writes them; only the members FrmFactuCompraPool reads.

Namespace EFacturaEs

    ''' <summary>
    ''' Instances are the root of the XML tree. The root element must be named Facturae and sit in
    ''' the class namespace, or deserialization fails; the child elements below it are read without
    ''' a namespace.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae", IsNullable:=False)>
    Public Class Facturae
        ''' <summary>
        ''' The Parties element is optional to the serializer: if it is absent, this property stays
        ''' Nothing, so callers must test it before reading either party.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Parties As PartiesType
        ''' <summary>
        ''' Invoice entries are read from inside an Invoices wrapper element. With IsNullable set to
        ''' False, a Nothing entry is left out when writing, not written as a nil element. If the
        ''' wrapper is absent, the property stays Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        <System.Xml.Serialization.XmlArrayItemAttribute("Invoice", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property Invoices As InvoiceType()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class PartiesType
        ''' <summary>
        ''' Like BuyerParty, this is Nothing when its element is absent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property SellerParty As BusinessType
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property BuyerParty As BusinessType
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class BusinessType
        ''' <summary>
        ''' Only a LegalEntity child is mapped, and it becomes a LegalEntityType. Any other child
        ''' element under the party is skipped and Item stays Nothing, so readers should use
        ''' TryCast, not a direct cast.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("LegalEntity", GetType(LegalEntityType), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Item As Object
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class LegalEntityType
        ''' <summary>
        ''' An absent element leaves Nothing, not an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property CorporateName As String
        ''' <summary>
        ''' TradeName is read separately from CorporateName, and either one can be Nothing on its
        ''' own.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TradeName As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class InvoiceType
        ''' <summary>
        ''' Series code and number come from the header; IssueDate and the billing period come from
        ''' InvoiceIssueData.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InvoiceHeader As InvoiceHeaderType
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InvoiceIssueData As InvoiceIssueDataType
        ''' <summary>
        ''' Each tax is a Tax element inside a TaxesOutputs wrapper. A missing wrapper leaves
        ''' Nothing, so totals loops need a null check.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        <System.Xml.Serialization.XmlArrayItemAttribute("Tax", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property TaxesOutputs As TaxOutputType()
        ''' <summary>
        ''' Lines are InvoiceLine elements inside an Items wrapper; the wrapper takes its name from
        ''' this property.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        <System.Xml.Serialization.XmlArrayItemAttribute("InvoiceLine", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property Items As InvoiceLineType()
        ''' <summary>
        ''' Each due payment is an Installment element inside PaymentDetails, which may be absent
        ''' and then leaves Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        <System.Xml.Serialization.XmlArrayItemAttribute("Installment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property PaymentDetails As InstallmentType()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class InvoiceHeaderType
        ''' <summary>
        ''' The number is kept as text, so leading zeros or letters survive; convert it only where a
        ''' numeric value is certain.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InvoiceNumber As String
        ''' <summary>
        ''' The series is often omitted, which leaves Nothing; joining it to the number must handle
        ''' that.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InvoiceSeriesCode As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class InvoiceIssueDataType
        ''' <summary>
        ''' DataType date reads and writes only the day in yyyy-MM-dd form, with time zero. An
        ''' absent element leaves Date's default value, not Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property IssueDate As Date
        ''' <summary>
        ''' The period is optional; when it is absent, the property is Nothing and its dates can't
        ''' be read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InvoicingPeriod As PeriodDates
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class PeriodDates
        ''' <summary>
        ''' Like IssueDate, this is date-only and falls back to Date's default when it is missing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property StartDate As Date
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property EndDate As Date
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class TaxOutputType
        ''' <summary>
        ''' The element text must equal one of the enum's mapped strings exactly; any other text
        ''' makes Deserialize throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TaxTypeCode As TaxTypeCodeType
        ''' <summary>
        ''' Numbers are parsed in XML's invariant format, so "21.00" reads as 21 whatever the
        ''' machine culture, and "21,00" fails.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TaxRate As Double
        ''' <summary>
        ''' The base and the tax amount each wrap a single TotalAmount element, so the value is read
        ''' as TaxableBase.TotalAmount.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TaxableBase As AmountType
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TaxAmount As AmountType
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class AmountType
        ''' <summary>
        ''' Being a Double, a missing element yields 0. Sums built from these values carry binary
        ''' rounding, so round before comparing amounts.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TotalAmount As Double
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class InvoiceLineType
        ''' <summary>
        ''' Quantity, unit price and total cost are read independently; TotalCost is taken as given,
        ''' not recomputed from the other two.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Quantity As Double
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property UnitPriceWithoutTax As Double
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property TotalCost As Double
        ''' <summary>
        ''' The article code stays as text and is Nothing when the line has none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ArticleCode As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Class InstallmentType
        ''' <summary>
        ''' The due date is date-only; a missing element gives Date's default value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property InstallmentDueDate As Date
        ''' <summary>
        ''' An absent amount reads as 0, which can't be told apart from a real zero installment.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property InstallmentAmount As Double
    End Class

    ''' <summary>
    ''' Each member maps to the two-digit text it carries, so an element containing 01 deserializes
    ''' as Item01 and Item01 serializes back as 01.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")>
    Public Enum TaxTypeCodeType
        ''' <summary>
        ''' The member name and the mapped string must stay paired; renaming a member is harmless,
        ''' but changing the string breaks reading existing files.
        ''' </summary>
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
        <System.Xml.Serialization.XmlEnumAttribute("14")>
        Item14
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
        <System.Xml.Serialization.XmlEnumAttribute("28")>
        Item28
        ''' <summary>
        ''' 29 is the highest mapped code; text such as 30 has no member and fails deserialization.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("29")>
        Item29
    End Enum
End Namespace
