' Writes the body of one electronic invoice as XML into a caller-supplied XmlTextWriter. It reads
' the invoice header from the first row of dtFact, the customer from the first row of dtAbonados
' and one InvoiceLine per row of dtLineas, along with class fields such as NumFactura, Importe and
' eqInEur. Elements are emitted in a fixed order: header, issue data, tax outputs, totals, items,
' payment details through DetallesDePago, then additional data that can embed the invoice PDF and
' free text built after CrearLecturas and CrearDireccionSuminitro, ending with CrearExtensiones.
' Failures surface only through the shared errorGen flag: a missing issue date shows a message and
' returns early, and any exception is caught, so in both cases the writer is left with open
' elements and the caller must check errorGen before using the output. Every number written is
' formatted in the current culture and then has its commas replaced by dots.
Imports System.Data.SqlClient
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Math
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class FacturaE

    ''' <summary>
    ''' Fills the Invoice element for the current invoice and only writes to the writer it receives.
    ''' It relies on dtFact and dtAbonados each holding at least one row and on dtLineas being
    ''' loaded before the call.
    ''' </summary>
    Private Sub CrearCuerpoFacturas(ByRef XMLW As XmlTextWriter)
        Dim RectificativaBool As Boolean
        Dim RectificativaBool2 As Boolean
        Try

            Dim RetencionesBool As Boolean = False
            Dim AnexoBool As Boolean = False
            Dim SubvencionesBool As Boolean = False
            Dim SerieFacturaBool As Boolean = False
            Dim EsDevolucionBool As Boolean = False

            ' Invoice is opened here and closed only by the last WriteEndElement inside the Try,
            ' so any early return or exception leaves it open in the writer.
            XMLW.WriteStartElement("Invoice")
            XMLW.WriteStartElement("InvoiceHeader")

            XMLW.WriteStartElement("InvoiceNumber")
            ' The number comes from the class field NumFactura, which is also quoted in the
            ' missing-date message below.
            XMLW.WriteString(NumFactura)
            XMLW.WriteEndElement()

            If SerieFacturaBool Then
                XMLW.WriteStartElement("InvoiceSeriesCode")
                XMLW.WriteString("Numero de serie de factura")
                XMLW.WriteEndElement()
            End If

            ' The document type and the invoice class are fixed literals written for every
            ' invoice; nothing in the data changes them.
            XMLW.WriteStartElement("InvoiceDocumentType")
            XMLW.WriteString("FC")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoiceClass")
            XMLW.WriteString("OO")
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() ' InvoiceHeader

            XMLW.WriteStartElement("InvoiceIssueData")
            ' The issue date is the only header field checked for DBNull before use. Without it
            ' the method sets errorGen, shows a message naming the invoice and returns while
            ' Invoice and InvoiceIssueData are still open, so the caller must discard the output
            ' whenever errorGen is set.
            If dtFact(0).Item("Fecha") Is DBNull.Value Then
                errorGen = True
                MessageBox.Show("Falla la fecha de la factura " & NumFactura)
                Exit Sub
            Else
                XMLW.WriteStartElement("IssueDate")
                ' The cell is turned into text, reparsed with the current culture and written as
                ' yyyy-MM-dd, a four-digit year followed by a two-digit month and day.
                XMLW.WriteString(DateTime.Parse(dtFact(0).Item("Fecha")).ToString("yyyy-MM-dd"))
                XMLW.WriteEndElement()
            End If
            Dim OperacionFechaBool As Boolean = False
            If OperacionFechaBool Then
                XMLW.WriteStartElement("OperationDate")
                XMLW.WriteString(DateTime.Parse(dtFact(0).Item("FechaLectura")).ToString("yyyy-MM-dd"))
                XMLW.WriteEndElement()
            End If

            Dim CabeceraDescripcion As Boolean = False
            If CabeceraDescripcion Then
                XMLW.WriteStartElement("PlaceOfIssue")
                XMLW.WriteStartElement("PostCode")
                If Emp.CP.Length < 5 Then
                    CodPostal5 = Emp.CP
                    For j = 0 To 5 - Emp.CP.Length
                        CodPostal5 = "0" & Emp.CP
                    Next
                Else
                    CodPostal5 = Emp.CP
                End If
                XMLW.WriteString(CodPostal5)
                XMLW.WriteEndElement()
                If 0 = 1 Then
                    XMLW.WriteStartElement("PlaceOfIssueDescription")
                    XMLW.WriteString(Emp.Domicilio)
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            ' The invoicing period runs from FechaLecturaAnt to FechaLectura. Neither cell is
            ' checked for DBNull, so a missing value throws into the outer Catch and the invoice
            ' is marked with errorGen.
            XMLW.WriteStartElement("InvoicingPeriod")
            XMLW.WriteStartElement("StartDate")
            XMLW.WriteString(DateTime.Parse(dtFact(0).Item("FechaLecturaAnt")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("EndDate")
            XMLW.WriteString(DateTime.Parse(dtFact(0).Item("FechaLectura")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            ' The invoice currency and, a few lines below, the tax currency are both fixed as EUR.
            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement()

            If False = True Then
                XMLW.WriteStartElement("ExchangeRateDetails")
                XMLW.WriteStartElement("ExchangeRate")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("ExchangeRateDate")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TaxCurrencyCode")
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("LanguageName")
            Select Case dtAbonados(0).Item("Corte").ToString.ToUpper
                Case "E"
                    XMLW.WriteString("es")
                Case "C"
                    XMLW.WriteString("ca")
                Case "G"
                    XMLW.WriteString("ga")
                Case "I"
                    XMLW.WriteString("en")
                Case Else
            End Select

            XMLW.WriteEndElement()
            XMLW.WriteEndElement() '--InvoiceIssueData

            Dim TotalImpuesto As Double = 0
            Dim Impuestos As Boolean = False
            If Not IsDBNull(dtFact(0).Item("TotalImpuesto")) Then
                ' TotalImpuesto is parsed only when the column is non-null, so a null cell leaves
                ' it at 0.
                TotalImpuesto = Double.Parse(dtFact(0).Item("TotalImpuesto").ToString)
                Impuestos = True
            End If


            'Parte TAXES
            Dim OpcImp As String
            ' Tax type is 01 when the invoice has no second rate, meaning Base2, IVA2 and Cuota2
            ' are all null. Otherwise it is 02 for Ceuta or Melilla and 01 for any other city.
            ' This test checks DBNull only, while writing the second Tax element below depends on
            ' Base2 being nonzero.
            If IsDBNull(dtFact(0).Item("Base2")) AndAlso IsDBNull(dtFact(0).Item("IVA2")) AndAlso IsDBNull(dtFact(0).Item("Cuota2")) Then

                OpcImp = "01"

            Else
                ' Upper-casing makes the city match case-insensitive, but it is otherwise exact,
                ' so a value with surrounding spaces falls back to 01.
                If dtFact(0).Item("texto-ciudad").ToString.ToUpper = "CEUTA" Or dtFact(0).Item("texto-ciudad").ToString.ToUpper = "MELILLA" Then
                    OpcImp = "02"
                Else
                    OpcImp = "01"
                End If
            End If


            ' The overall IVA rate is parsed without a DBNull check. A null cell becomes empty
            ' text and Double.Parse throws into the outer Catch. The same holds for ImporteIva and
            ' BaseImponible below.
            Dim IVA As Double = Double.Parse(dtFact(0).Item("Iva").ToString)
            Dim Iva1 As Double
            ' Iva1, Iva2, cuota1, cuota2, Base1 and Base2 are optional. Each is parsed only when
            ' the cell is neither DBNull nor empty text and otherwise becomes 0, which the later
            ' Base2 = 0 tests rely on to choose the single-rate layout. Double.Parse follows the
            ' current culture, so the stored decimal separator must match it.
            If Not IsDBNull(dtFact(0).Item("Iva1")) Then
                If dtFact(0).Item("Iva1").ToString <> "" Then
                    Iva1 = Double.Parse(dtFact(0).Item("Iva1").ToString)
                Else
                    Iva1 = 0
                End If
            Else
                Iva1 = 0
            End If
            Dim Iva2 As Double
            If Not IsDBNull(dtFact(0).Item("Iva2")) Then
                If dtFact(0).Item("Iva2").ToString <> "" Then
                    Iva2 = Double.Parse(dtFact(0).Item("Iva2").ToString)
                Else
                    Iva2 = 0
                End If
            Else
                Iva2 = 0
            End If

            Dim ImporteIva As Double = Double.Parse(dtFact(0).Item("ImporteIva").ToString)
            Dim Cuota1 As Double
            If Not IsDBNull(dtFact(0).Item("cuota1")) Then
                If dtFact(0).Item("cuota1").ToString <> "" Then
                    Cuota1 = Double.Parse(dtFact(0).Item("cuota1").ToString)
                Else
                    Cuota1 = 0
                End If
            Else
                Cuota1 = 0
            End If
            Dim Cuota2 As Double
            If Not IsDBNull(dtFact(0).Item("cuota2")) Then
                If dtFact(0).Item("cuota2").ToString <> "" Then
                    Cuota2 = Double.Parse(dtFact(0).Item("cuota2").ToString)
                Else
                    Cuota2 = 0
                End If
            Else
                Cuota2 = 0
            End If

            Dim BaseImp As Double = Double.Parse(dtFact(0).Item("BaseImponible").ToString)
            Dim Base1 As Double
            If Not IsDBNull(dtFact(0).Item("Base1")) Then
                If dtFact(0).Item("Base1").ToString <> "" Then
                    Base1 = Double.Parse(dtFact(0).Item("Base1").ToString)
                Else
                    Base1 = 0
                End If
            Else
                Base1 = 0
            End If
            Dim Base2 As Double
            If Not IsDBNull(dtFact(0).Item("Base2")) Then
                If dtFact(0).Item("Base2").ToString <> "" Then
                    Base2 = Double.Parse(dtFact(0).Item("Base2").ToString)
                Else
                    Base2 = 0
                End If
            Else
                Base2 = 0
            End If
            ' TaxesOutputs stays open until the end of the tax section and receives one or two Tax
            ' children.
            XMLW.WriteStartElement("TaxesOutputs")
            Impuestos = True
            Impuestos = False
            If Impuestos = True Then
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteString("07")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                Dim Porcentaje As Double = Double.Parse(dtFact(0).Item("TotalImpuesto"))
                Dim TaxRate As Double = Convert.ToDouble(Decimal.Round(Double.Parse(dtFact(0).Item("Impuesto") * dtFact(0).Item("coeficiente")), 2, MidpointRounding.AwayFromZero))
                XMLW.WriteString(TaxRate.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                Dim TaxableBase As Double = (Porcentaje * 100) / TaxRate
                XMLW.WriteString(TaxableBase.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(Porcentaje.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            ' The first Tax element covers either the whole invoice or its first rate. When Base2
            ' is 0 it takes IVA, BaseImponible and ImporteIva; otherwise it takes Iva1, Base1 and
            ' Cuota1, and a second Tax follows. Example: Base1 100, Iva1 21, Cuota1 21, Base2 50,
            ' Iva2 10, Cuota2 5 gives one Tax with 21.00, 100.00, 21.00 and a second with 10.00,
            ' 50.00, 5.00.
            XMLW.WriteStartElement("Tax")
            XMLW.WriteStartElement("TaxTypeCode")
            XMLW.WriteString(OpcImp)
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TaxRate")
            If Base2 = 0 Then
                ' Format F writes the culture's default decimals, two in common cultures, with no
                ' group separators. The Replace turns a decimal comma into a dot, so 21 is written
                ' as 21.00 whether the culture uses a comma or a dot.
                XMLW.WriteString(IVA.ToString("F").Replace(",", "."))
            Else
                XMLW.WriteString(Iva1.ToString("F").Replace(",", "."))
            End If

            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TaxableBase")

            XMLW.WriteStartElement("TotalAmount")
            If Base2 = 0 Then
                XMLW.WriteString(BaseImp.ToString("F").Replace(",", "."))
            Else
                XMLW.WriteString(Base1.ToString("F").Replace(",", "."))
            End If
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TaxAmount")
            XMLW.WriteStartElement("TotalAmount")
            If Base2 = 0 Then
                XMLW.WriteString(ImporteIva.ToString("F").Replace(",", "."))
            Else
                XMLW.WriteString(Cuota1.ToString("F").Replace(",", "."))
            End If
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            If False = True Then 'DATOS PARA EL TIPO 08
                XMLW.WriteStartElement("SpecialTaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("SpecialTaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("EquivalenceSurcharge")
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            ' Closes the first Tax element; the optional second rate follows as a separate
            ' sibling.
            XMLW.WriteEndElement()


            ' The second Tax element is written only for a nonzero Base2. It repeats the OpcImp
            ' type code, so both rates share one tax type, and it carries Iva2, Base2 and Cuota2.
            If Base2 <> 0 Then
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteString(OpcImp)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                XMLW.WriteString(Iva2.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(Base2.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()

                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(Cuota2.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()

                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                XMLW.WriteEndElement() '--Tax
            End If
            ' Closes TaxesOutputs before the totals begin.
            XMLW.WriteEndElement() '--Taxes


            If RetencionesBool Then 'RETENCIONES DE NUESTRAS FACTURAS
                XMLW.WriteStartElement("TaxesWithheld")
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()


                XMLW.WriteEndElement() 'RETENCIONES
            End If

            ' The totals reuse invoice-level figures. TotalGrossAmount and
            ' TotalGrossAmountBeforeTaxes are both BaseImponible, while InvoiceTotal,
            ' TotalOutstandingAmount and TotalExecutableAmount all come from the class field
            ' Importe, so those three always match each other.
            XMLW.WriteStartElement("InvoiceTotals")
            XMLW.WriteStartElement("TotalGrossAmount")

            XMLW.WriteString(BaseImp.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If False = True Then
                XMLW.WriteStartElement("GeneralDiscounts")
                XMLW.WriteStartElement("Discount")
                XMLW.WriteStartElement("DiscountReason")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("DiscountRate")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("DiscountAmount")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If
            If 1 = 2 Then
                XMLW.WriteStartElement("TotalGeneralDiscounts")
                XMLW.WriteEndElement()
            Else
            End If
            ' TotalGeneralSurcharges is written as 0.00 only when talqreac is DBNull; a non-null
            ' talqreac leaves the element out altogether.
            If IsDBNull(dtFact(0).Item("talqreac")) Then
                XMLW.WriteStartElement("TotalGeneralSurcharges")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement()
            Else
            End If
            XMLW.WriteStartElement("TotalGrossAmountBeforeTaxes")
            XMLW.WriteString(BaseImp.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TotalTaxOutputs")
            ' DataRow column lookup ignores case, so ImporteIVA here is the same cell already
            ' parsed into ImporteIva. TotalTaxOutputs therefore equals the TaxAmount written when
            ' there is a single rate.
            XMLW.WriteString(Double.Parse(dtFact(0).Item("ImporteIVA")).ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            ' TotalTaxesWithheld is always the literal 0.00; no withholding amount is computed
            ' from the data.
            XMLW.WriteStartElement("TotalTaxesWithheld")
            XMLW.WriteString("0.00")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoiceTotal")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            If False = True Then
                XMLW.WriteStartElement("Subsidies")
                Dim asd As Integer
                asd = 1
                For k = 0 To asd
                    XMLW.WriteStartElement("Subsidy")
                    XMLW.WriteStartElement("SubsidyDescription")
                    XMLW.WriteEndElement()
                    If 1 = 2 Then
                        XMLW.WriteStartElement("SubsidyRate")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteStartElement("SubsidyAmount")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                Next
                XMLW.WriteEndElement()
            End If

            If False = True Then
                XMLW.WriteStartElement("PaymentsOnAccount")
                Dim asd As Integer
                asd = 1
                For k = 0 To asd
                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteStartElement("PaymentOnAccountDate")
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                Next
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("ReimbursableExpenses")
                Dim asd As Integer
                asd = 1
                For k = 0 To asd
                    XMLW.WriteStartElement("ReimbursableExpenses")
                    If 1 = 2 Then
                        XMLW.WriteStartElement("ReimbursableExpensesSellerParty")
                        XMLW.WriteStartElement("PersonTypeCode")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("ResidenceTypeCode")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("TaxIdentificationNumber")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    End If
                    If 1 = 2 Then
                        XMLW.WriteStartElement("ReimbursableExpensesBuyerParty")
                        XMLW.WriteStartElement("PersonTypeCode")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("ResidenceTypeCode")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("TaxIdentificationNumber")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    End If
                    If 1 = 2 Then
                        XMLW.WriteStartElement("IssueDate")
                        XMLW.WriteEndElement()
                    End If
                    If 1 = 2 Then
                        XMLW.WriteStartElement("InvoiceNumber")
                        XMLW.WriteEndElement()
                    End If
                    If SerieFacturaBool Then
                        XMLW.WriteStartElement("InvoiceSeriesCode")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteStartElement("ReimbursableExpensesAmount")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                Next
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("TotalFinancialExpenses")
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TotalOutstandingAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If False = True Then
                XMLW.WriteStartElement("TotalPaymentsOnAccount")
                XMLW.WriteEndElement()
            End If
            If False = True Then
                XMLW.WriteStartElement("AmountsWithheld")
                XMLW.WriteStartElement("WithholdingReason")
                XMLW.WriteEndElement()
                If 1 = 2 Then
                    XMLW.WriteStartElement("WithholdingRate")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteStartElement("WithholdingAmount")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TotalExecutableAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If False = True Then
                XMLW.WriteStartElement("TotalReimbursableExpenses")
                XMLW.WriteEndElement()
            End If

            XMLW.WriteEndElement() '--InvoiceTotals

            XMLW.WriteStartElement("Items")
            ' Each row of dtLineas becomes one InvoiceLine, with columns read by position: 0
            ' description, 2 quantity, 4 total cost, 5 discount reason, 6 discount amount, 7 gross
            ' amount and 8 an optional line rate. Whatever fills dtLineas must keep this column
            ' order.
            For Each Row_Iterator In dtLineas.Rows
                XMLW.WriteStartElement("InvoiceLine")

                ' Every line repeats the customer's CodAbonado as its contract reference, taken
                ' from the first row of dtAbonados.
                XMLW.WriteStartElement("IssuerContractReference")
                XMLW.WriteString(dtAbonados(0).Item("CodAbonado"))
                XMLW.WriteEndElement()

                ' FileReference is added only when Referenciaext2 is both non-null and non-empty.
                ' The DBNull test must come first, because comparing DBNull with a string through
                ' late binding throws.
                If Not dtAbonados(0).Item("Referenciaext2") Is DBNull.Value Then
                    If dtAbonados(0).Item("Referenciaext2") <> "" Then
                        XMLW.WriteStartElement("FileReference")
                        XMLW.WriteString(dtAbonados(0).Item("Referenciaext2"))
                        XMLW.WriteEndElement()
                    End If

                End If
                XMLW.WriteStartElement("ItemDescription")
                XMLW.WriteString(Row_Iterator(0))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("Quantity")
                ' Quantity is written without a format string, so it keeps its own significant
                ' digits: 2.5 is written as 2.5, not 2.50.
                XMLW.WriteString(Double.Parse(Row_Iterator(2)).ToString.Replace(",", "."))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("UnitPriceWithoutTax")
                ' The unit price is |total cost| / |quantity| with six decimals and falls back to
                ' 0.000000 otherwise, for example when the quantity is 0. Example: cost -12.5 and
                ' quantity -4 give 3.125000, while Quantity and TotalCost keep their minus signs.
                If IsNumeric(Row_Iterator(2)) AndAlso Abs(Row_Iterator(2)) > 0 And IsNumeric(Row_Iterator(4)) Then
                    XMLW.WriteString(Double.Parse(Abs(Row_Iterator(4)) / Abs(Row_Iterator(2))).ToString("F06").Replace(",", "."))

                Else
                    XMLW.WriteString(("0.000000"))
                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TotalCost")
                ' TotalCost uses six decimals, the same precision as the unit price above.
                XMLW.WriteString(Double.Parse(Row_Iterator(4)).ToString("F06").Replace(",", "."))
                XMLW.WriteEndElement()

                ' DiscountsAndRebates is written only when column 6 holds a value. The reason
                ' comes from column 5 and the amount from column 6, formatted with six decimals.
                If Not IsNothing(Row_Iterator(6)) AndAlso Not IsDBNull(Row_Iterator(6)) Then
                    XMLW.WriteStartElement("DiscountsAndRebates")
                    XMLW.WriteStartElement("Discount")
                    XMLW.WriteStartElement("DiscountReason")
                    XMLW.WriteString(Row_Iterator(5))
                    XMLW.WriteEndElement()
                    If 1 = 2 Then
                        XMLW.WriteStartElement("DiscountRate")
                        XMLW.WriteEndElement()
                    End If
                    Dim DA As Double = Double.Parse(Row_Iterator(6))
                    XMLW.WriteStartElement("DiscountAmount")
                    XMLW.WriteString(DA.ToString("F06").Replace(",", "."))

                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If
                ' GrossAmount from column 7 is also written as the line's TaxableBase and is the
                ' base of its tax amount below.
                Dim GrosAmount As Double = Double.Parse(Row_Iterator(7))
                XMLW.WriteStartElement("GrossAmount")
                XMLW.WriteString(GrosAmount.ToString("F06").Replace(",", "."))
                XMLW.WriteEndElement()

                ' Each line gets exactly one Tax element. Its type code is 07 when Impuestos is
                ' set and OpcImp otherwise.
                XMLW.WriteStartElement("TaxesOutputs")
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                If Impuestos = True Then
                    XMLW.WriteString("07")
                Else
                    XMLW.WriteString(OpcImp)
                End If

                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                ' Parsed only when Impuestos is set, so Impuesto and Coeficiente must then be numeric
                ' or the whole invoice fails through the outer Catch.
                Dim TaxRateImp As Double = If(Impuestos, Double.Parse(dtFact(0).Item("Impuesto")) * Double.Parse(dtFact(0).Item("Coeficiente")), 0)
                ' The rate is chosen in this order: TaxRateImp when Impuestos is set, else column
                ' 8 when it is non-null and nonzero, else the invoice IVA. A stored line rate of 0
                ' is therefore treated like a missing one and replaced by IVA.
                Dim TaxRateIva As Double = 0
                If Impuestos = True Then
                    XMLW.WriteString(TaxRateImp.ToString("F").Replace(",", "."))
                Else
                    If Not IsDBNull(Row_Iterator(8)) Then
                        ' Assigning the cell to a Double converts it implicitly, so non-numeric
                        ' text in column 8 throws into the outer Catch.
                        TaxRateIva = Row_Iterator(8)
                    Else
                        TaxRateIva = 0
                    End If

                    If TaxRateIva <> 0 Then
                        XMLW.WriteString(TaxRateIva.ToString("F").Replace(",", "."))
                    Else
                        XMLW.WriteString(IVA.ToString("F").Replace(",", "."))
                    End If

                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString((GrosAmount).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                ' The tax amount is GrossAmount times the rate chosen above divided by 100,
                ' rounded on its own for each line. Example: GrossAmount 80 at a rate of 21 gives
                ' 16.80.
                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                If Impuestos = True Then
                    XMLW.WriteString(((GrosAmount * TaxRateImp) / 100).ToString("F").Replace(",", "."))
                Else
                    If TaxRateIva <> 0 Then
                        XMLW.WriteString(((GrosAmount * TaxRateIva) / 100).ToString("F").Replace(",", "."))
                    Else
                        XMLW.WriteString(((GrosAmount * IVA) / 100).ToString("F").Replace(",", "."))
                    End If

                End If
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()
                XMLW.WriteEndElement() '--Tax
                XMLW.WriteEndElement() '--TaxOutputs

                If True Then
                    ' Every line carries the same period as the header, from FechaLecturaAnt to
                    ' FechaLectura.
                    XMLW.WriteStartElement("LineItemPeriod")
                    XMLW.WriteStartElement("StartDate")
                    XMLW.WriteString(DateTime.Parse(dtFact(0).Item("FechaLecturaAnt")).ToString("yyy-MM-dd"))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("EndDate")
                    XMLW.WriteString(DateTime.Parse(dtFact(0).Item("FechaLectura")).ToString("yyy-MM-dd"))
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() '----InvoiceLine
            Next
            XMLW.WriteEndElement() 'Items
            ' Payment details are written only when the customer has a FormaPagoFacturaE value.
            ' Any exception raised inside DetallesDePago is swallowed by the empty Catch, so it
            ' neither sets errorGen nor stops the invoice, and whatever it had already written
            ' stays in the output.
            Try
                If Not dtAbonados(0).Item("FormaPagoFacturaE") Is DBNull.Value Then
                    DetallesDePago(XMLW)
                End If
            Catch
            End Try

            If AnexoBool Then
                XMLW.WriteStartElement("LegalLiterals")
                Dim NumLiterales As Integer = 1
                If NumLiterales > 0 Then
                    For j = 0 To NumLiterales
                        XMLW.WriteStartElement("LegalReference")
                        XMLW.WriteEndElement()
                    Next
                End If
                XMLW.WriteEndElement()
            End If
            Dim Datosadicionales As Boolean = False
            ' Datosadicionales is False, so this condition holds for every invoice and OrElse does
            ' not call EVREVIA here; AdditionalData is always written.
            If Datosadicionales = False OrElse EVREVIA(dtAbonados(0).Item("CodAbonado")) Then
                XMLW.WriteStartElement("AdditionalData") '        Bloque opcional 1,n
                If RectificativaBool Then
                    XMLW.WriteStartElement("RelatedInvoice")
                    XMLW.WriteEndElement()
                End If
                ' EVREVIA is evaluated again for the same customer code here and on the next test,
                ' so it has to give the same answer on each call for the branches to agree.
                If RectificativaBool2 OrElse EVREVIA(dtAbonados(0).Item("CodAbonado")) Then
                    ' Only customers for whom EVREVIA returns true get the invoice PDF embedded.
                    If EVREVIA(dtAbonados(0).Item("CodAbonado")) Then
                        XMLW.WriteStartElement("RelatedDocuments")
                        Dim NumAdjuntos As Integer = 1 'numero de pdfs que se pueden incorporar
                        ' The single Attachment declares no compression, pdf format and BASE64
                        ' encoding, matching the raw bytes encoded below.
                        XMLW.WriteStartElement("Attachment")
                        Dim AttachmentCompressionAlgorithm As Boolean = True
                        If AttachmentCompressionAlgorithm Then
                            XMLW.WriteStartElement("AttachmentCompressionAlgorithm")
                            XMLW.WriteString("NONE")
                            XMLW.WriteEndElement()
                        End If

                        XMLW.WriteStartElement("AttachmentFormat")
                        XMLW.WriteString("pdf")
                        XMLW.WriteEndElement()
                        Dim AttachmentEncoding As Boolean = True
                        If AttachmentEncoding Then
                            XMLW.WriteStartElement("AttachmentEncoding")
                            XMLW.WriteString("BASE64")
                            XMLW.WriteEndElement()
                        End If

                        Dim AttachmentDescription As Boolean = True
                        If AttachmentDescription Then
                            XMLW.WriteStartElement("AttachmentDescription")
                            XMLW.WriteString("PDF FACTURA")
                            XMLW.WriteEndElement()
                        End If

                        XMLW.WriteStartElement("AttachmentData")
                        Dim filename2 As String
                        ' The PDF path is looked up by company and invoice number in
                        ' facturaspdfclientes, with ISNULL turning a null name into empty text.
                        ' The command runs on the shared connection db, which must already be
                        ' open.
                        Dim cmd23 As New SqlCommand("Select isnull(NombrePDF,'') as PDF from facturaspdfclientes  where empresa=@Empresa and Factura=@Factura", db)
                        ' Both parameters are typed Int, so CodigoEmpresa, once trimmed, must hold
                        ' digits only or the command fails when it runs.
                        cmd23.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                        cmd23.Parameters.Add("@Factura", SqlDbType.Int).Value = dtFact(0).Item("NumFactura")
                        ' ExecuteScalar gives Nothing when no row matches and empty text when the
                        ' stored name is null. In both cases ReadAllBytes below throws, the outer
                        ' Catch sets errorGen and the invoice is marked failed.
                        filename2 = cmd23.ExecuteScalar
                        ' The whole PDF is read into memory and written as a single Base64 text
                        ' node, which is about a third larger than the file.
                        Dim File = IO.File.ReadAllBytes(filename2)
                        XMLW.WriteString(Convert.ToBase64String(File))
                        XMLW.WriteEndElement()
                        ' These close Attachment and then RelatedDocuments.
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    Else
                        XMLW.WriteStartElement("RelatedDocuments")
                        Dim NumAdjuntos As Integer = 1 'numero de pdfs que se pueden incorporar
                        For j = 0 To NumAdjuntos
                            XMLW.WriteStartElement("Attachment")
                            Dim AttachmentCompressionAlgorithm As Boolean = False
                            If AttachmentCompressionAlgorithm Then
                                XMLW.WriteStartElement("AttachmentCompressionAlgorithm")
                                XMLW.WriteEndElement()
                            End If

                            XMLW.WriteStartElement("AttachmentFormat")
                            XMLW.WriteEndElement()
                            Dim AttachmentEncoding As Boolean = False
                            If AttachmentEncoding Then
                                XMLW.WriteStartElement("AttachmentEncoding")
                                XMLW.WriteEndElement()
                            End If

                            Dim AttachmentDescription As Boolean = False
                            If AttachmentDescription Then
                                XMLW.WriteStartElement("AttachmentDescription")
                                XMLW.WriteEndElement()
                            End If


                            XMLW.WriteStartElement("AttachmentData")
                            XMLW.WriteEndElement()
                            XMLW.WriteEndElement()
                        Next
                        XMLW.WriteEndElement()
                    End If

                Else

                End If
                If Datosadicionales = False Then
                    Dim SubscriberData As Boolean = False

                    ' InvoiceAdditionalInformation receives one free-text value assembled from
                    ' CUPS, IdContrato, DireccionSuministro and Me.Lecturas.
                    XMLW.WriteStartElement("InvoiceAdditionalInformation")

                    ' Both calls must stay ahead of the text assembly, because it reads
                    ' Me.Lecturas and DireccionSuministro right afterwards.
                    CrearLecturas()
                    CrearDireccionSuminitro()
                    If Not dtFact(0).Item("IdContrato") Is DBNull.Value Then
                        If dtFact(0).Item("IdContrato") <> "" Then
                            ' The text starts with CUPS and adds " Expediente " and IdContrato
                            ' only when IdContrato is non-null and non-empty. DireccionSuministro
                            ' and the earlier Me.Lecturas follow, each on its own line, and the
                            ' result replaces Me.Lecturas.
                            Me.Lecturas = dtFact(0).Item("CUPS") & " Expediente " & dtFact(0).Item("IdContrato") & vbCrLf & DireccionSuministro & vbCrLf & Me.Lecturas
                        Else
                            Me.Lecturas = dtFact(0).Item("CUPS") & vbCrLf & DireccionSuministro & vbCrLf & Me.Lecturas
                        End If
                    Else
                        Me.Lecturas = dtFact(0).Item("CUPS") & vbCrLf & DireccionSuministro & vbCrLf & Me.Lecturas
                    End If

                    ' Left keeps at most the first 2500 characters, so a 3000-character text loses
                    ' its last 500. The cut always falls in the tail, where the earlier
                    ' Me.Lecturas content sits.
                    XMLW.WriteString(Left(Me.Lecturas, 2500))
                    XMLW.WriteEndElement()
                    ' Extensions wraps whatever CrearExtensiones writes through the same writer.
                    ' That method must leave its own elements closed so the next WriteEndElement
                    ' closes Extensions.
                    XMLW.WriteStartElement("Extensions")
                    CrearExtensiones(XMLW)
                    XMLW.WriteEndElement()
                    ' Closes AdditionalData; the WriteEndElement after the If closes Invoice.
                    XMLW.WriteEndElement()
                End If
            End If
            XMLW.WriteEndElement()

        Catch ex As Exception
            errorGen = True
        End Try

    End Sub

End Class
