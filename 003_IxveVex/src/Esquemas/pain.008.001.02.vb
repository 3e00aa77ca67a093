' ISO 20022 pain.008.001.02 (SEPA direct debit initiation) schema classes, as xsd.exe writes them with the root type named CstmrDrctDbInitn; only the members frmDiscoBanco uses.

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02", IsNullable:=False)>
Public Class Document
    ''' <summary>
    ''' The element name comes from the property, CstmrDrctDbtInitn, and not from the type name
    ''' CstmrDrctDbInitn. Renaming the property changes the XML, while renaming the class does not
    ''' change this element.
    ''' </summary>
    Public Property CstmrDrctDbtInitn As CstmrDrctDbInitn
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class CstmrDrctDbInitn
    Public Property GrpHdr As GroupHeader39
    ''' <summary>
    ''' Each array entry is written as one PmtInf element directly under the initiation element.
    ''' Nothing writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PmtInf")>
    Public Property PmtInf As PaymentInstructionInformation4()
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class GroupHeader39
    Public Property MsgId As String
    Public Property CreDtTm As Date
    ''' <summary>
    ''' The count is written exactly as the caller formats it and is not checked against the
    ''' transactions.
    ''' </summary>
    Public Property NbOfTxs As String
    Public Property CtrlSum As Decimal
    ''' <summary>
    ''' CtrlSum is written only when this flag is True. On reading, the flag is set when the element
    ''' was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property CtrlSumSpecified As Boolean
    ''' <summary>
    ''' InitgPty uses the same PartyIdentification32 as the creditor and the debtors, so its Id can
    ''' hold either an organisation or a private identification.
    ''' </summary>
    Public Property InitgPty As PartyIdentification32
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PaymentInstructionInformation4
    Public Property PmtInfId As String
    ''' <summary>
    ''' PaymentMethod2Code has a single member, so PmtMtd is always written as DD, even when it is
    ''' never assigned.
    ''' </summary>
    Public Property PmtMtd As PaymentMethod2Code
    ''' <summary>
    ''' BtchBookg has no Specified flag, so it is always written as true or false.
    ''' </summary>
    Public Property BtchBookg As Boolean
    Public Property NbOfTxs As String
    Public Property CtrlSum As Decimal
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property CtrlSumSpecified As Boolean
    Public Property PmtTpInf As PaymentTypeInformation20
    ''' <summary>
    ''' Only the date is written, and any time of day in the value is lost.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property ReqdColltnDt As Date
    Public Property Cdtr As PartyIdentification32
    Public Property CdtrAcct As CashAccount16
    Public Property CdtrAgt As BranchAndFinancialInstitutionIdentification4
    ''' <summary>
    ''' ChrgBr is always written, and an unassigned value goes out as DEBT, the first member. Each
    ''' transaction also carries its own ChrgBr.
    ''' </summary>
    Public Property ChrgBr As ChargeBearerType1Code
    ''' <summary>
    ''' The creditor scheme identifier is held in a full PartyIdentification32. Because Party6Choice
    ''' here accepts PrvtId, the identifier can go through Id, PrvtId and Othr, with SchmeNm naming
    ''' the scheme.
    ''' </summary>
    Public Property CdtrSchmeId As PartyIdentification32
    ''' <summary>
    ''' Transactions follow the block header as repeated DrctDbtTxInf elements, with no wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DrctDbtTxInf")>
    Public Property DrctDbtTxInf As DirectDebitTransactionInformation9()
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PaymentTypeInformation20
    Public Property SvcLvl As ServiceLevel8Choice
    ''' <summary>
    ''' SvcLvl and LclInstrm are each left out when Nothing. When present, each writes exactly one
    ''' of Cd or Prtry.
    ''' </summary>
    Public Property LclInstrm As LocalInstrument2Choice
    Public Property SeqTp As SequenceType1Code
    ''' <summary>
    ''' SeqTp is written only when SeqTpSpecified is True. With the flag False the sequence type is
    ''' omitted whatever SeqTp holds. With the flag True and SeqTp unassigned, FRST is written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property SeqTpSpecified As Boolean
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class LocalInstrument2Choice
    ''' <summary>
    ''' ItemElementName picks the element name Cd or Prtry from ItemChoiceType5, and an unassigned
    ''' value means Cd.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Cd", GetType(String))>
    <System.Xml.Serialization.XmlElementAttribute("Prtry", GetType(String))>
    <System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
    Public Property Item As String
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ItemElementName As ItemChoiceType5
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class DirectDebitTransactionInformation9
    Public Property PmtId As PaymentIdentification1
    ''' <summary>
    ''' The amount is a direct InstdAmt element here, not wrapped in an Object choice as in the
    ''' credit transfer classes, so the compiler fixes its type.
    ''' </summary>
    Public Property InstdAmt As ActiveOrHistoricCurrencyAndAmount
    Public Property ChrgBr As ChargeBearerType1Code
    Public Property DrctDbtTx As DirectDebitTransaction6
    Public Property DbtrAgt As BranchAndFinancialInstitutionIdentification4
    Public Property Dbtr As PartyIdentification32
    Public Property DbtrAcct As CashAccount16
    Public Property RmtInf As RemittanceInformation5
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class DirectDebitTransaction6
    ''' <summary>
    ''' Mandate data is the only content of DrctDbtTx, so Nothing here omits the whole element.
    ''' </summary>
    Public Property MndtRltdInf As MandateRelatedInformation6
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class MandateRelatedInformation6
    Public Property MndtId As String
    ''' <summary>
    ''' The signature date is written as yyyy-MM-dd, and only when DtOfSgntrSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property DtOfSgntr As Date
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property DtOfSgntrSpecified As Boolean
    ''' <summary>
    ''' AmdmntInd is written as true or false only when AmdmntIndSpecified is True. AmdmntInfDtls
    ''' has no flag of its own, so it is written whenever it is non-Nothing, whatever AmdmntInd
    ''' says.
    ''' </summary>
    Public Property AmdmntInd As Boolean
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property AmdmntIndSpecified As Boolean
    Public Property AmdmntInfDtls As AmendmentInformationDetails6
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class AmendmentInformationDetails6
    ''' <summary>
    ''' The amendment detail holds only the previous debtor account, which goes through
    ''' CashAccount16 as an IBAN.
    ''' </summary>
    Public Property OrgnlDbtrAcct As CashAccount16
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PartyIdentification32
    Public Property Nm As String
    Public Property PstlAdr As PostalAddress6
    Public Property Id As Party6Choice
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PostalAddress6
    Public Property Ctry As String
    <System.Xml.Serialization.XmlElementAttribute("AdrLine")>
    Public Property AdrLine As String()
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class Party6Choice
    ''' <summary>
    ''' The element name follows the runtime type of Item: an OrganisationIdentification4 writes
    ''' OrgId and a PersonIdentification5 writes PrvtId. Any other type makes serialization throw.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("OrgId", GetType(OrganisationIdentification4))>
    <System.Xml.Serialization.XmlElementAttribute("PrvtId", GetType(PersonIdentification5))>
    Public Property Item As Object
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class OrganisationIdentification4
    <System.Xml.Serialization.XmlElementAttribute("Othr")>
    Public Property Othr As GenericOrganisationIdentification1()
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class GenericOrganisationIdentification1
    Public Property Id As String
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PersonIdentification5
    ''' <summary>
    ''' Othr is written as repeated elements, one per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Othr")>
    Public Property Othr As GenericPersonIdentification1()
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class GenericPersonIdentification1
    Public Property Id As String
    ''' <summary>
    ''' SchmeNm is optional and is left out when Nothing.
    ''' </summary>
    Public Property SchmeNm As PersonIdentificationSchemeName1Choice
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PersonIdentificationSchemeName1Choice
    ''' <summary>
    ''' ItemElementName picks Cd or Prtry, as in the other choices, and defaults to Cd.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Cd", GetType(String))>
    <System.Xml.Serialization.XmlElementAttribute("Prtry", GetType(String))>
    <System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
    Public Property Item As String
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ItemElementName As ItemChoiceType1
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class ServiceLevel8Choice
    <System.Xml.Serialization.XmlElementAttribute("Cd", GetType(String))>
    <System.Xml.Serialization.XmlElementAttribute("Prtry", GetType(String))>
    <System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
    Public Property Item As String
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ItemElementName As ItemChoiceType4
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class CashAccount16
    Public Property Id As AccountIdentification4Choice
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class AccountIdentification4Choice
    ''' <summary>
    ''' Only a String is accepted here, and it is written as IBAN.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IBAN", GetType(String))>
    Public Property Item As Object
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class BranchAndFinancialInstitutionIdentification4
    Public Property FinInstnId As FinancialInstitutionIdentification7
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class FinancialInstitutionIdentification7
    Public Property BIC As String
    Public Property Othr As GenericFinancialIdentification1
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class GenericFinancialIdentification1
    Public Property Id As String
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class PaymentIdentification1
    Public Property EndToEndId As String
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class ActiveOrHistoricCurrencyAndAmount
    ''' <summary>
    ''' Ccy is an attribute and Value is the text. An amount of 12.50 in euros is written as an
    ''' InstdAmt element with Ccy set to EUR and text 12.50, because the decimal keeps its scale.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Ccy As String
    <System.Xml.Serialization.XmlTextAttribute()>
    Public Property Value As Decimal
End Class

<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Class RemittanceInformation5
    <System.Xml.Serialization.XmlElementAttribute("Ustrd")>
    Public Property Ustrd As String()
End Class

''' <summary>
''' Members are written by name, so their spelling is the XML code. FRST is what an unassigned SeqTp
''' holds.
''' </summary>
<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Enum SequenceType1Code
    FRST
    RCUR
    FNAL
    OOFF
End Enum

<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Enum PaymentMethod2Code
    DD
End Enum

<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")>
Public Enum ChargeBearerType1Code
    DEBT
    CRED
    SHAR
    SLEV
End Enum

''' <summary>
''' Each choice identifier enum serves one choice class: this one serves
''' PersonIdentificationSchemeName1Choice, ItemChoiceType4 serves ServiceLevel8Choice and
''' ItemChoiceType5 serves LocalInstrument2Choice. Members must keep the names Cd and Prtry to match
''' the element names, and IncludeInSchema False keeps the enum out of generated schemas.
''' </summary>
<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02", IncludeInSchema:=False)>
Public Enum ItemChoiceType1
    Cd
    Prtry
End Enum

<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02", IncludeInSchema:=False)>
Public Enum ItemChoiceType4
    Cd
    Prtry
End Enum

<System.SerializableAttribute(),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:iso:std:iso:20022:tech:xsd:pain.008.001.02", IncludeInSchema:=False)>
Public Enum ItemChoiceType5
    Cd
    Prtry
End Enum
