' ISO 20022 pain.001.001.03 (SEPA credit transfer initiation, the banks' successor of norma 34) schema classes, as xsd.exe writes them with the root type named CstmrCdtTrfInitn; only the members frmDiscoBanco34 and frmDiscoDevoluciones34 use.

Namespace norma34

    ''' <summary>
    ''' Document is the XmlSerializer root type, so it reads and writes a Document element in the
    ''' pain.001.001.03 namespace, and input whose root element is in another namespace fails to
    ''' deserialize. The norma34 namespace lets these classes share names such as Document and
    ''' PartyIdentification32 with the pain.008 classes without clashing.
    ''' </summary>
    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03", IsNullable:=False)>
    Public Class Document
        ''' <summary>
        ''' XmlSerializer leaves out a member that is Nothing, so an unset value here writes an
        ''' empty Document element.
        ''' </summary>
        Public Property CstmrCdtTrfInitn As CstmrCdtTrfInitn
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class CstmrCdtTrfInitn
        Public Property GrpHdr As GroupHeader32
        ''' <summary>
        ''' An array with XmlElementAttribute writes one PmtInf element per entry directly under
        ''' CstmrCdtTrfInitn, with no wrapper element. Nothing or an empty array writes none, and
        ''' reading it back gives the entries in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PmtInf")>
        Public Property PmtInf As PaymentInstructionInformation3()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class GroupHeader32
        Public Property MsgId As String
        ''' <summary>
        ''' CreDtTm has no DataType, so it is written as a full xs:dateTime that includes the time,
        ''' unlike ReqdExctnDt.
        ''' </summary>
        Public Property CreDtTm As Date
        ''' <summary>
        ''' NbOfTxs is a String, so the count is written exactly as the caller formats it. Nothing
        ''' here checks it against the number of transactions.
        ''' </summary>
        Public Property NbOfTxs As String
        ''' <summary>
        ''' The Decimal is written in invariant form with a point and keeps its scale, so 1234.50 is
        ''' written as 1234.50 under any culture.
        ''' </summary>
        Public Property CtrlSum As Decimal
        ''' <summary>
        ''' XmlSerializer writes CtrlSum only when CtrlSumSpecified is True, so a sum assigned
        ''' without setting this flag is dropped. On reading, the flag becomes True when a CtrlSum
        ''' element was present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property CtrlSumSpecified As Boolean
        Public Property InitgPty As PartyIdentification32
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class PaymentInstructionInformation3
        Public Property PmtInfId As String
        ''' <summary>
        ''' Enum members are written by name, for example TRF. PmtMtd has no Specified flag, so it
        ''' is always written, and an unassigned value goes out as CHK, the first member.
        ''' </summary>
        Public Property PmtMtd As PaymentMethod3Code
        Public Property BtchBookg As Boolean
        Public Property NbOfTxs As String
        Public Property CtrlSum As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property CtrlSumSpecified As Boolean
        Public Property PmtTpInf As PaymentTypeInformation19
        ''' <summary>
        ''' DataType date writes only the yyyy-MM-dd part and drops any time of day.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property ReqdExctnDt As Date
        Public Property Dbtr As PartyIdentification32
        Public Property DbtrAcct As CashAccount16
        Public Property DbtrAgt As BranchAndFinancialInstitutionIdentification4
        ''' <summary>
        ''' Transactions follow the block header as one CdtTrfTxInf element per array entry, with no
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CdtTrfTxInf")>
        Public Property CdtTrfTxInf As CreditTransferTransactionInformation10()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class PaymentTypeInformation19
        Public Property SvcLvl As ServiceLevel8Choice
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class CreditTransferTransactionInformation10
        Public Property PmtId As PaymentIdentification1
        Public Property Amt As AmountType3Choice
        ''' <summary>
        ''' ChrgBr has no Specified flag, so it is always written. An unassigned value goes out as
        ''' DEBT, the first member.
        ''' </summary>
        Public Property ChrgBr As ChargeBearerType1Code
        Public Property CdtrAgt As BranchAndFinancialInstitutionIdentification4
        Public Property Cdtr As PartyIdentification32
        Public Property CdtrAcct As CashAccount16
        Public Property RmtInf As RemittanceInformation5
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class AmountType3Choice
        ''' <summary>
        ''' Item is typed Object, but this attribute admits only ActiveOrHistoricCurrencyAndAmount,
        ''' which is written as InstdAmt. Any other type makes serialization throw, and Nothing
        ''' leaves Amt empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("InstdAmt", GetType(ActiveOrHistoricCurrencyAndAmount))>
        Public Property Item As Object
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class PartyIdentification32
        Public Property Nm As String
        Public Property PstlAdr As PostalAddress6
        Public Property Id As Party6Choice
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class PostalAddress6
        Public Property Ctry As String
        <System.Xml.Serialization.XmlElementAttribute("AdrLine")>
        Public Property AdrLine As String()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class Party6Choice
        ''' <summary>
        ''' Only OrgId is declared here, so Item must hold an OrganisationIdentification4. The
        ''' pain.008 class of the same name also accepts PrvtId.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("OrgId", GetType(OrganisationIdentification4))>
        Public Property Item As Object
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class OrganisationIdentification4
        <System.Xml.Serialization.XmlElementAttribute("Othr")>
        Public Property Othr As GenericOrganisationIdentification1()
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class GenericOrganisationIdentification1
        Public Property Id As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class ServiceLevel8Choice
        ''' <summary>
        ''' Cd and Prtry are both strings, so the serializer cannot tell them apart by type and
        ''' takes the element name from ItemElementName. If that is unassigned, Cd is written,
        ''' because it is the first member of ItemChoiceType4.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Cd", GetType(String))>
        <System.Xml.Serialization.XmlElementAttribute("Prtry", GetType(String))>
        <System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item As String
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName As ItemChoiceType4
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class CashAccount16
        Public Property Id As AccountIdentification4Choice
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class AccountIdentification4Choice
        ''' <summary>
        ''' The account can be given only as an IBAN string. A non-String value in this Object
        ''' property makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("IBAN", GetType(String))>
        Public Property Item As Object
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class BranchAndFinancialInstitutionIdentification4
        Public Property FinInstnId As FinancialInstitutionIdentification7
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class FinancialInstitutionIdentification7
        ''' <summary>
        ''' BIC and Othr are each left out when Nothing. Nothing here stops both from being written
        ''' at once.
        ''' </summary>
        Public Property BIC As String
        Public Property Othr As GenericFinancialIdentification1
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class GenericFinancialIdentification1
        Public Property Id As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class PaymentIdentification1
        Public Property EndToEndId As String
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class ActiveOrHistoricCurrencyAndAmount
        ''' <summary>
        ''' Ccy becomes an attribute and Value becomes the element text, so 45.30 in euros is
        ''' written as an InstdAmt element with Ccy set to EUR and text 45.30.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Ccy As String
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value As Decimal
    End Class

    <System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Class RemittanceInformation5
        <System.Xml.Serialization.XmlElementAttribute("Ustrd")>
        Public Property Ustrd As String()
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Enum PaymentMethod3Code
        ''' <summary>
        ''' The member names are the XML codes themselves, so renaming a member changes the output.
        ''' Reordering the members changes which value is the default.
        ''' </summary>
        CHK
        TRF
        TRA
    End Enum

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")>
    Public Enum ChargeBearerType1Code
        DEBT
        CRED
        SHAR
        SLEV
    End Enum

    ''' <summary>
    ''' This enum exists only as the choice identifier for ServiceLevel8Choice, and IncludeInSchema
    ''' False keeps it out of generated schemas. Its member names must match the Cd and Prtry
    ''' element names in the attribute list, or the serializer cannot map them.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.001.001.03", IncludeInSchema:=False)>
    Public Enum ItemChoiceType4
        Cd
        Prtry
    End Enum
End Namespace
