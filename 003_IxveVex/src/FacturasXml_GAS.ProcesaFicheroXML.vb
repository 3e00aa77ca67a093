Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every row of the grid's data table and imports the invoice XML held in its Fichero
    ''' column. Rows in state Abierto whose incident code is not 1, 2 or 3 are imported. Rows in
    ''' state Rechazado are only filed. Each database command runs on db as soon as it is
    ''' reached and no transaction is opened here. An exception therefore leaves earlier
    ''' invoices, and the earlier steps of the current invoice, stored.
    ''' </summary>
    Public Sub ProcesaFicheroXML()

        ' Every failure inside the loop ends up in the single handler at the end. That
        ' includes a missing XML table, a CUPS shorter than 20 characters, or an incident code
        ' with no text row. The handler ends the whole run, so the remaining grid rows are not
        ' touched and the grid is not reloaded.
        Try
            ' DataSource is read late-bound as an Object, so Rows and count are resolved at run
            ' time against the bound DataTable. When that table is empty, no XML is parsed,
            ' nothing is written to the database and no file is saved. Only the warning in the
            ' final Else is shown.
            If gridDatos.DataSource.Rows.count <> 0 Then
                ' The incident texts are loaded once. dv is refiltered by Codigo before each
                ' use and dv(0) is read straight away. Every code used below (4, 5, 7, 8, 11,
                ' 12, 13 and 14) therefore needs a row in IncidenciasXMLFacturas, or dv(0)
                ' throws and ends the run.
                Dim cmdIncidencias As SqlCommand = New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                ' The incident catalogue is read in full once per run, before the loop. Texts
                ' added to IncidenciasXMLFacturas while a run is in progress are therefore not
                ' seen until the next run.
                Dim adpIncidencias As SqlDataAdapter = New SqlDataAdapter(cmdIncidencias)
                Dim cmdbIncidencias As SqlCommandBuilder = New SqlCommandBuilder(adpIncidencias)
                Dim dtIncidencias As DataTable = New DataTable
                adpIncidencias.Fill(dtIncidencias)
                ' Until a RowFilter is set, dv shows every incident row. Each incident block below
                ' sets the filter to its own code just before it reads dv(0). A filter left over
                ' from an earlier invoice or incident therefore never affects the next lookup.
                Dim dv As DataView = New DataView(dtIncidencias)

                Dim row As DataRow
                ' The loop only reads the bound rows. Every change goes through separate commands
                ' on db, so the DataTable being enumerated is never modified and the enumeration
                ' stays valid. The grid only shows the new states after the reload at the end.
                For Each row In gridDatos.DataSource.Rows
                    ' textoIncidencias starts from the text already stored for the grid row,
                    ' so the incidents found now are appended to it rather than replacing it.
                    textoIncidencias = ""
                    ' textoIncidencias is a member field shared with the rest of the class, not a
                    ' local. A DBNull column becomes an empty string here, so the later += appends
                    ' always work on text. The text written back to FacturasXML keeps what was
                    ' stored before, followed by this run's incidents.
                    textoIncidencias = (IIf(Not IsDBNull(row("TextoIncidencia")), row("TextoIncidencia"), ""))

                    Dim Documento As DataSet = New DataSet
                    ' Fichero holds the whole invoice XML as text, and it is parsed from memory,
                    ' so no file is opened here. The same text is parsed a second time with
                    ' XmlDocument when the file is saved into the Aceptados or Rechazados folders.
                    Dim Texto As New IO.StringReader(row("Fichero").ToString)
                    Dim xmlFileReader As XmlTextReader

                    ' An XmlTextReader is created explicitly so that its XmlResolver can be
                    ' cleared before ReadXml reads the first node.
                    xmlFileReader = New XmlTextReader(Texto)
                    ' With XmlResolver set to Nothing, no external DTD or entity is fetched
                    ' while the invoice text is read into the DataSet.
                    xmlFileReader.XmlResolver = Nothing
                    ' ReadXml infers one DataTable for each repeated element. It links nested
                    ' elements through generated columns such as factura_Id, listaconceptos_Id
                    ' and medidor_Id, numbered from 0 in document order. Every Select filter
                    ' below depends on those generated names.
                    Documento.ReadXml(xmlFileReader)

                    Dim codigoIncidencia As Object

                    ' codigoIncidencia is an Object, so every comparison with 1, 2, 3, 10 and 0 in
                    ' this method is late-bound. It starts from the stored code. After the reset
                    ' below, it takes a new code only while it is still 0, which is why the first
                    ' incident found in this run wins.
                    codigoIncidencia = row("codigoIncidencia")

                    ' Incident codes 1, 2 and 3 keep an open row out of both branches: it is
                    ' neither imported nor filed and stays Abierto. Any other stored code
                    ' except 10 is cleared next, so a re-import starts with no incident. Code
                    ' 10 is kept and later stops the reading from being written, although the
                    ' invoice is still marked Procesado.
                    If row("Estado") = "Abierto" And (codigoIncidencia <> 1 And codigoIncidencia <> 2 And codigoIncidencia <> 3) Then

                        ' Example: a row stored with code 7 starts this run at 0, so 7 is raised
                        ' again only if its condition still holds. A row stored with 10 keeps 10
                        ' for the whole run, and no incident found later replaces it, because each
                        ' block only writes the code when it is 0.
                        If codigoIncidencia <> 10 Then
                            codigoIncidencia = 0
                        End If

                        Dim crear As Boolean = False
                        Dim nombre_fichero As String = ""
                        Dim id_remesa As String = ""
                        Dim codigoSolicitud As String = ""
                        Dim tipoFactura As String = ""
                        Dim telef_urgencias As String = ""
                        Dim pto_svdo As Double = 0
                        Dim denominacion As String = ""
                        Dim urlcontacto As String = ""
                        Dim emailcontacto As String = ""
                        Dim telefonocontacto As String = ""
                        Dim linea_base_termino_cte_eneg() As String = New String(24) {}
                        Dim linea_por_eneg_consum_kw() As String = New String(24) {}
                        Dim linea_cte_eneg_consum_eur_kw() As Double = New Double(24) {}
                        Dim pcttasacnmc As Double = 0
                        Dim pctcuotagts As Double = 0
                        Dim clase_fact As String = ""
                        Dim tipoLectura As String = ""
                        ' fechaDesdeMcp and fechaHastaMcp hold the reading window. They start from
                        ' the first meter and are widened for consecutive two-meter or four-meter
                        ' periods. The start can also move by one day against the last stored
                        ' reading. The receipt, the new reading and the control row all take their
                        ' dates from these two variables.
                        Dim fechaDesdeMcp As Date
                        Dim emp_emisora As Integer
                        Dim fechaHastaMcp As Date
                        Dim CentroDistribuidora As Integer = 0
                        Dim emp_destino As Integer
                        Dim cups As String = ""
                        Dim CodAbonado As Integer = 0
                        ' meses is the Periodos month count of the matched subscriber. Here it is
                        ' only compared with 2 for incident 11. The period rollover reads Meses
                        ' from dtT1 again, and MesesPeriodo runs its own query.
                        Dim meses As Long = 0
                        Dim tipoExtra As String = ""
                        Dim numSerieMedidor1 As String = ""
                        Dim numSerieMedidor2 As String = ""
                        Dim nif As String = ""
                        Dim numfactura As String = ""
                        Dim Factura As String = ""
                        Dim ImporteTotal As Double = 0
                        Dim BaseImponible As Double = 0
                        Dim Base1 As Double = 0
                        Dim Base2 As Double = 0
                        Dim BaseAux2 As Double = 0
                        Dim BaseAux3 As Double = 0
                        Dim CuotaIva As Double = 0
                        Dim Cuota1 As Double = 0
                        Dim Cuota2 As Double = 0
                        Dim CuotaAux2 As Double = 0
                        Dim CuotaAux3 As Double = 0
                        Dim ImporteEnerP2 As Double = 0
                        Dim ImporteEnerP3 As Double = 0
                        Dim tarifa As String = ""
                        Dim alqReac As Double = 0
                        Dim ImporteCesionContador As Double = 0
                        Dim IVA1 As Integer = 0
                        Dim IVA As Integer = 0
                        Dim IVA2 As Integer = 0
                        Dim IVAAux2 As Integer = 0
                        Dim IVAAux3 As Integer = 0
                        Dim fechaBoe, fechaFactura As Date
                        Dim ImportePotencia As Double = 0
                        Dim ImporteEner As Double = 0
                        Dim importe_canon As Double = 0
                        ' These keep their default Date when the invoice has no canon concept.
                        ' They are only read when importe_canon is not 0, which needs at least one
                        ' canon row, and every canon row sets both dates. So the defaults never
                        ' reach the daily-rate division.
                        Dim fechaDesdeCanon, fechaHastaCanon As Date
                        ' These three Doubles are filled from the numerator rows chosen for the
                        ' meter layout. They become P1ActivaAnterior, P1ActivaActual and
                        ' P1ActivaConsumo of the reading, LecturaP1Ant, LecturaP1Act and ConsumoP1
                        ' of the toll invoice, and the P1 columns of the control row.
                        Dim lectura_activa_ant As Double = 0
                        Dim lectura_activa_act As Double = 0
                        Dim consumo_activa As Double = 0
                        Dim periodocalculo As Double = 0
                        Dim periodocalculorectificadora As Double = 0
                        Dim conSegundoMedidor As Boolean = False
                        Dim PrecioEnerP2 As Double = 0
                        Dim PrecioEnerP3 As Double = 0
                        Dim PrecioEnerP1 As Double = 0
                        Dim TextoEnerP1 As String = ""
                        ' contadorActiva collects the consumption of the additional list or lists
                        ' in the two-, three- and four-meter layouts. With one meter it stays 0.
                        ' Added to ajuste, it becomes P1Activa of the new reading and decides
                        ' whether that reading is marked as an extra line.
                        Dim contadorActiva As Double = 0
                        ' ajuste sums the ajuste values of the meters that are read. In every
                        ' branch the meter's value is added once per matching numerator row, not
                        ' once per meter. Its final total is also copied into ajuste2 for
                        ' ExtraTotalActiva and incident 14.
                        Dim ajuste As Double = 0
                        ' factor_conversion keeps only the last value read from an additional
                        ' meter. kwh, by contrast, accumulates across all additional meters and
                        ' rows. Both are stored in the Adicional columns of the reading.
                        Dim factor_conversion As Double = 0
                        Dim kwh As Double = 0
                        ' These are Objects so they take the database values of AñoLectura and
                        ' BimLectura as they come. The +1, the rollover tests and the string
                        ' concatenations into the Lecturas queries are all resolved at run time.
                        Dim anyoLectura, bimLectura As Object
                        ' conLectura becomes True only when the subscriber has no stored reading
                        ' and the company has AltasDirectas 1. It then makes the new reading also
                        ' go to GrabarLecturasIniciales.
                        Dim conLectura As Boolean = False
                        ' textoSegundoAparato is reset for each invoice before the meter blocks.
                        ' It is filled only when meters carry different serials, and it becomes
                        ' the Texto of the reading when there is extra consumption.
                        Dim textoSegundoAparato As String
                        ' pseudoFactura is filled from NumPseudoFactura. An empty string stands
                        ' for no pseudo-invoice. It is the value that the incident update and the
                        ' control row search use for PseudoFactura.
                        Dim pseudoFactura As String

                        ' Only the first cabecera, datosempresaemisora and datosempresadestino
                        ' rows are read. A file without any one of these elements makes
                        ' Tables(...) return Nothing, and indexing it throws.
                        Dim dsObj_Cabecera As DataRow = Documento.Tables("cabecera")(0)
                        ' The header row supplies the issuer code, the destination code and the
                        ' message type. The issuer code is read from it again when the final
                        ' Procesado or Rechazado state is written.
                        Dim dsObj_DatosEmpresaEmisora As DataRow = Documento.Tables("datosempresaemisora")(0)
                        Dim dsObj_DatosEmpresaDestino As DataRow = Documento.Tables("datosempresadestino")(0)

                        ' These are the defaults when no factura element matches the grid row.
                        ' idfact stays "0", so the factura whose generated factura_Id is 0
                        ' (the first one in the file) is used.
                        Dim idfact As String = "0"
                        ' pseudofact keeps "0" unless a match on the pseudo number replaces it,
                        ' and it is used only after such a match. The default therefore never
                        ' reaches a Select filter.
                        Dim pseudofact As String = "0"
                        ' tipocampo only chooses the filter that picks dsObj_Factura. The concept,
                        ' BOE, meter, contact and cost lists are always looked up through idfact,
                        ' the factura_Id of the element the loop matched.
                        Dim tipocampo As String = "factura_Id="

                        ' A file with no factura element makes Tables("factura") return Nothing.
                        ' The loop then throws into the outer handler and the whole run ends.
                        For Each RowFacturas As DataRow In Documento.Tables("factura").Rows
                            ' When the grid row carries a pseudo-invoice number, the element
                            ' must match both the invoice number and the pseudo-invoice
                            ' number, and it is selected by NumPseudoFactura. Without one, the
                            ' invoice number alone decides and the element is selected by its
                            ' factura_Id.
                            If Not row("Pseudofactura") Is DBNull.Value AndAlso row("Pseudofactura") <> "" Then
                                ' And evaluates both comparisons. If the grid row has a pseudo
                                ' number but the file's factura table has no NumPseudoFactura
                                ' column, reading that column throws here even when the invoice
                                ' numbers differ.
                                If RowFacturas("numfactura") = row("NumFactura") And RowFacturas("NumPseudoFactura") = row("Pseudofactura") Then
                                    tipocampo = "numpseudofactura="
                                    ' Example: with three factura elements and a match on the
                                    ' third, idfact becomes "2", the generated id of the third
                                    ' element.
                                    idfact = RowFacturas("factura_Id")
                                    ' The pseudo number is wrapped in quotes because it is
                                    ' placed in a DataTable.Select filter as a string literal.
                                    pseudofact = "'" & RowFacturas("NumPseudoFactura") & "'"
                                    ' Because of Exit For, the first matching element wins when a
                                    ' file repeats the same invoice number.
                                    Exit For
                                End If
                            Else
                                If RowFacturas("numfactura") = row("NumFactura") Then
                                    tipocampo = "factura_Id="
                                    idfact = RowFacturas("factura_Id")
                                    Exit For
                                End If
                            End If

                        Next

                        Dim dsObj_Factura As Object

                        ' Example: a match on pseudo number P-7 gives the filter
                        ' numpseudofactura='P-7'. If several elements share that pseudo number,
                        ' Select returns the first of them, while idfact still points at the
                        ' element found by the loop.
                        If tipocampo = "numpseudofactura=" Then
                            dsObj_Factura = Documento.Tables("factura").Select(tipocampo & pseudofact)(0)
                        Else
                            ' Select(...)(0) throws when no element carries that id. The outer
                            ' handler then ends the run.
                            dsObj_Factura = Documento.Tables("factura").Select(tipocampo & idfact)(0)
                        End If

                        ' The concept list and the BOE list must exist for the chosen invoice,
                        ' otherwise Select(...)(0) throws. Item(0) of the list row is taken as
                        ' the id that the concepto and boe child rows carry.
                        Dim id_lista_conceptos As Object = Documento.Tables("listaconceptos").Select("factura_Id=" & idfact)(0).Item(0)
                        ' ds_conceptos can be empty. Every concept sum below then stays 0, the
                        ' 0007/0008 lookups find nothing, and no extra reading lines or
                        ' miscellaneous invoice lines are produced.
                        Dim ds_conceptos() As DataRow = Documento.Tables("concepto").Select("listaconceptos_Id=" & id_lista_conceptos)

                        Dim id_lista_boe As Object = Documento.Tables("listaboe").Select("factura_Id=" & idfact)(0).Item(0)
                        ' ds_boe must hold at least one row. Its first fecboe is read later
                        ' without a guard, and an empty list ends the run at that point.
                        Dim ds_boe() As DataRow = Documento.Tables("boe").Select("listaboe_Id=" & id_lista_boe)

                        ' An invoice with a meter list goes through the reading import below.
                        ' An invoice without one goes to the Else branch and is stored as a
                        ' miscellaneous invoice in FacturasVariosXML.
                        If Documento.Tables.Contains("listamedidores") AndAlso Documento.Tables("listamedidores").Select("factura_Id=" & idfact).Length > 0 Then
                            ' This is the same filter as the test above. Only the first
                            ' listamedidores row of this invoice is used.
                            Dim id_listamedidores As Object = Documento.Tables("listamedidores").Select("factura_Id=" & idfact)(0).Item(0)
                            ' medidor keeps document order, so medidor(0) is the first meter
                            ' element of the invoice. Its Count selects exactly one of the one-,
                            ' two-, three- or four-meter blocks below. With five or more meters
                            ' none of them runs, and the readings keep their "0" defaults.
                            Dim medidor() As DataRow = Documento.Tables("medidor").Select("listamedidores_Id=" & id_listamedidores)

                            ' Numerators are read only from the first meter's list.
                            ' ds_numerador holds just the rows whose listanumeradores_Id
                            ' equals that one id, so the per-list filters further down find
                            ' rows for that single value only. For other list ids they fall
                            ' back to ns where the code provides it.
                            Dim id_listanumeradores As Object = Documento.Tables("listanumeradores").Select("medidor_Id=" & medidor(0).Item("medidor_Id"))(0).Item(0)
                            ' If the first meter has no listanumeradores row, Select(...)(0)
                            ' throws and ends the run. ds_numerador can still be empty when the
                            ' list has no numerador children.
                            Dim ds_numerador() As DataRow = Documento.Tables("numerador").Select("listanumeradores_Id=" & id_listanumeradores)

                            ' These two indexes are set only in the two-meter and four-meter
                            ' blocks. They are used both as indexes into medidor and as
                            ' listanumeradores_Id values, so a meter and its numerator list are
                            ' taken to share the same position.
                            Dim medidorPosterior, medidorAnterior As Integer

                            ' Tables("listacontactos") returns Nothing when the file has no
                            ' such element, so the contact block is optional. Each contact
                            ' field falls back to an empty string when its column is missing.
                            If Not IsNothing(Documento.Tables("listacontactos")) Then
                                ' When listacontactos exists but has no row for this invoice,
                                ' Select(...)(0) throws. This is outside the Try blocks, so the
                                ' run ends.
                                Dim id_lst_contactos As Object = Documento.Tables("listacontactos").Select("factura_Id=" & idfact)(0).Item(0)
                                Dim ds_contacto() As DataRow = Documento.Tables("contacto").Select("listacontactos_Id=" & id_lst_contactos)
                                Try
                                    ' Each Try covers both an empty ds_contacto, which throws on
                                    ' (0), and a missing column. Either case gives the empty
                                    ' fallback.
                                    denominacion = ds_contacto(0).Item("denominacion").ToString
                                Catch ex As Exception
                                    denominacion = ""
                                End Try
                                Try
                                    urlcontacto = ds_contacto(0).Item("url").ToString
                                Catch ex As Exception
                                    urlcontacto = ""
                                End Try
                                Try
                                    emailcontacto = ds_contacto(0).Item("email").ToString
                                Catch ex As Exception
                                    emailcontacto = ""
                                End Try
                                Try
                                    telefonocontacto = ds_contacto(0).Item("telefono").ToString
                                Catch ex As Exception
                                    telefonocontacto = ""
                                End Try

                            End If

                            ' imputacioncostes is optional. Its two percentages fall back to 0
                            ' when the column is missing or does not convert.
                            If Not IsNothing(Documento.Tables("imputacioncostes")) Then

                                ' As with the contacts, a present imputacioncostes table with no
                                ' row for this invoice throws here and ends the run.
                                Dim fila As DataRow = Documento.Tables("imputacioncostes").Select("factura_Id=" & idfact)(0)
                                Try
                                    ' XML decimals use '.', so every amount, reading and rate
                                    ' in this method is turned into text, the '.' is replaced
                                    ' with ',' and VB then converts that text with the current
                                    ' culture. This only gives the decimal value when the
                                    ' culture uses ',' as decimal separator: "12.50" becomes
                                    ' "12,50", which reads as 12.5. Every Replace(".", ",")
                                    ' below follows the same rule.
                                    pcttasacnmc = fila("pcttasacnmc").ToString().Replace(".", ",")
                                Catch ex As Exception
                                    pcttasacnmc = 0
                                End Try

                                Try
                                    pctcuotagts = fila("pctcuotagts").ToString().Replace(".", ",")
                                Catch ex As Exception
                                    pctcuotagts = 0
                                End Try

                            End If

                            ' A missing clasefact column counts as "N". tipoFactura drives two
                            ' things: the sign rule, which applies to "A", and whether a
                            ' reading is written, which happens only for "N".
                            Try
                                ' A clasefact column that exists but is empty gives "", not "N".
                                ' Such an invoice counts as neither type "N" nor type "A". No
                                ' reading is written for it, and AM is stored as "M".
                                tipoFactura = dsObj_Factura("clasefact").ToString
                            Catch ex As Exception
                                tipoFactura = "N"
                            End Try
                            If tipoFactura = "A" Or tipoFactura = "B" Or tipoFactura = "R" Then
                                crear = True
                            End If

                            Try
                                telef_urgencias = dsObj_Factura("telefurgencias").ToString
                            Catch ex As Exception
                                telef_urgencias = ""
                            End Try

                            Try
                                ' PresionSuministro is converted only when IsNumeric accepts
                                ' it, so a blank or non-numeric pressure gives 0 instead of an
                                ' exception.
                                If IsNumeric(medidor(0).Item("PresionSuministro").ToString().Replace(".", ",")) Then
                                    pto_svdo = medidor(0).Item("PresionSuministro").ToString().Replace(".", ",")
                                Else
                                    pto_svdo = 0
                                End If
                            Catch ex As Exception
                                pto_svdo = 0
                            End Try

                            nombre_fichero = dsObj_Cabecera("codtipomensaje")
                            ' codtipomensaje and tipopeaje are required, and a missing column
                            ' throws. codtipomensaje is stored later as TipoFichero. tipopeaje
                            ' is compared with the subscriber's tariff for incident 13.
                            tarifa = dsObj_Factura("tipopeaje")
                            Try
                                ' idremesa is optional. The fallback 0 is stored in the String
                                ' as "0".
                                id_remesa = dsObj_Factura("idremesa")
                            Catch ex As Exception
                                ' A DBNull idremesa cannot be assigned to a String, so it also
                                ' throws and falls back to "0".
                                id_remesa = 0
                            End Try

                            ' The reading window and reading type come from the first meter
                            ' and its first numerator. When the file has several meters, the
                            ' window and the readings are recomputed below.
                            fechaFactura = CType(dsObj_Factura("fecfactura"), Date)
                            ' ReadXml without a schema infers these columns as text. CType
                            ' therefore parses the date strings, and a value that does not parse
                            ' throws and ends the run.
                            fechaDesdeMcp = CType(medidor(0).Item("feclecant"), Date)
                            fechaHastaMcp = CType(medidor(0).Item("feclecact"), Date)
                            ' ds_numerador(0) throws when the first meter's list has no numerator.
                            ' tipolec is compared later only with "0" and "2".
                            tipoLectura = ds_numerador(0).Item("tipolec")

                            ' numfactura comes from the grid row, not from the XML. The receipt,
                            ' the toll invoice and the control row are keyed by it. The incident
                            ' update and the Procesado mark use the numfactura read from the XML
                            ' element instead.
                            numfactura = row("NumFactura")
                            Factura = numfactura

                            ' clase_fact is read from tipofactura and stored as TipoFactura.
                            ' tipoFactura and clase_factura are read from clasefact, which is
                            ' a different field.
                            clase_fact = dsObj_Factura("tipofactura")

                            If Factura.Length > 20 Then
                                ' Example: "ABCD12345678901234567890" has 24 characters, so the
                                ' series is "ABCD". A number of exactly 20 characters leaves
                                ' nothing and falls through to "E".
                                Factura = Factura.Substring(0, (Factura.Length - 20))
                            Else
                                Factura = ""
                            End If

                            ' Invoice numbers of 20 characters or fewer reach this point with
                            ' Factura empty, so their series becomes "E".
                            If Factura = "" Then Factura = "E"

                            Try
                                ' When the column exists but holds DBNull, the assignment to a
                                ' String throws, so the value also falls back to "".
                                pseudoFactura = dsObj_Factura("NumPseudoFactura")
                            Catch ex As Exception
                                pseudoFactura = ""
                            End Try

                            ' When the invoice has a pseudo-invoice number, the series is
                            ' taken from that number instead. It is later stored whole, with
                            ' ConPseudo set to "S".
                            If pseudoFactura > "" Then
                                If pseudoFactura.Length > 20 Then
                                    ' Example: a 23-character pseudo number keeps its first 3
                                    ' characters as the series. A pseudo number of 20 characters
                                    ' or fewer becomes the series whole.
                                    Factura = pseudoFactura.Substring(0, (pseudoFactura.Length - 20))
                                Else
                                    Factura = pseudoFactura
                                End If

                            End If
                            Dim clase_factura As String = ""
                            Try
                                ' This reads the same clasefact field as tipoFactura, with the
                                ' same "N" fallback. clase_factura is stored as ClaseFact on the
                                ' receipt.
                                clase_factura = dsObj_Factura("clasefact").ToString
                            Catch ex As Exception
                                clase_factura = "N"
                            End Try

                            ' Each concept loop adds up every row that carries the given code,
                            ' so repeated concepts accumulate. For example, two 0003 rows of
                            ' 1,50 and 2,00 give alqReac 3,5. The codes summed here must stay
                            ' in line with the exclusion list used later for the extra invoice
                            ' lines.
                            For Each row3 As DataRow In ds_conceptos
                                ' codconcepto holds the text of the XML element, so the test needs
                                ' the exact string "0003". A code written as "3" would not match.
                                If row3.Item("codconcepto") = "0003" Then
                                    ' alqReac ends up as talqreac and alquilermes on the receipt.
                                    ' Through ImporteAlquiler it also becomes ImporteAlquiler on
                                    ' the toll invoice.
                                    alqReac += row3.Item("importe").ToString().Replace(".", ",")
                                End If
                            Next

                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0014" Then
                                    ' ImporteCesionContador is stored under the same column name
                                    ' on the receipt, signed by the sign rule.
                                    ImporteCesionContador += row3.Item("importe").ToString().Replace(".", ",")
                                End If
                            Next

                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0017" Then
                                    ' ImporteEner becomes ImporteConsumo on the receipt and
                                    ' ImporteEnerP1 on the toll invoice.
                                    ImporteEner += row3.Item("importe").ToString().Replace(".", ",")
                                End If
                            Next

                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0016" Then
                                    ' ImportePotencia becomes ImportePotencia on the receipt and
                                    ' ImportePotP1 on the toll invoice.
                                    ImportePotencia += row3.Item("importe").ToString().Replace(".", ",")
                                End If
                            Next

                            ' Four concept codes feed importe_canon. The canon period comes
                            ' from the last matching row. A missing or unreadable FecDesde or
                            ' FecHasta falls back to the meter reading period, which the daily
                            ' canon below is divided over.
                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "1911" Or row3.Item("codconcepto") = "1912" Or row3.Item("codconcepto") = "1928" Or row3.Item("codconcepto") = "1936" Then
                                    ' importe_canon is stored as ImporteCanon. When it is
                                    ' non-zero, it also drives the CanonFinca lookup that sets the
                                    ' subscriber's canon code.
                                    importe_canon += row3.Item("importe").ToString().Replace(".", ",")
                                    Try
                                        ' Example: two canon rows, the first covering the first
                                        ' half of a month and the second the rest, leave the canon
                                        ' period at the second half. importe_canon still holds
                                        ' both amounts, so the daily rate is the full amount over
                                        ' the shorter period.
                                        fechaDesdeCanon = CType(row3.Item("FecDesde"), Date)
                                    Catch ex As Exception
                                        fechaDesdeCanon = fechaDesdeMcp
                                    End Try
                                    Try
                                        fechaHastaCanon = CType(row3.Item("FecHasta"), Date)
                                    Catch ex As Exception
                                        fechaHastaCanon = fechaHastaMcp
                                    End Try
                                End If
                            Next

                            ' emp_emisora is the issuer code searched in EmpresasDistribuidoras.
                            ' It is stored as EmpCualificadoPeaje on the toll invoice and as
                            ' Distribuidora on the control row.
                            emp_emisora = dsObj_Cabecera("empresaemisora")
                            Dim sel As String = "SELECT proveedor FROM EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo"
                            Dim cmd As SqlCommand = New SqlCommand(sel, db)
                            cmd.Parameters.Add("@codigo", SqlDbType.Int).Value = emp_emisora
                            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            Dim adp As SqlDataAdapter = New SqlDataAdapter(cmd)
                            Dim cmdb As SqlCommandBuilder = New SqlCommandBuilder(adp)
                            Dim dt As DataTable = New DataTable
                            ' dt holds the EmpresasDistribuidoras rows for this issuer and
                            ' company. Only the first row's Proveedor is read.
                            adp.Fill(dt)

                            Try
                                ' If EmpresasDistribuidoras has no row for the issuer, Rows(0)
                                ' throws. The message is then shown and Continue For skips the
                                ' invoice, which stays Abierto. An empty Proveedor becomes 0.
                                CentroDistribuidora = IIf(dt.Rows(0)("Proveedor").ToString <> "", dt.Rows(0)("Proveedor"), 0)
                            Catch ex As Exception
                                ' CentroDistribuidora is the supplier key of both
                                ' ReciboGraficoCompras and FacturaPeajeCompras. The IIf above
                                ' reads dt.Rows(0) in both arms, so an empty table throws there
                                ' and lands in this handler.
                                MessageBox.Show("La distribuidora con código " & emp_emisora & " no tiene un proveedor asociado", "Welnerio")
                                ' Continue For inside the Catch skips every later step for this
                                ' invoice, including the incident update. FacturasXML keeps its
                                ' stored incident code and text.
                                Continue For
                            End Try
                            ' emp_destino selects the Comercializadoras row whose fiscal and bank
                            ' data go on the receipt. It is also stored as Comercializadora on the
                            ' control row.
                            emp_destino = dsObj_Cabecera("empresadestino")

                            ' cups is kept whole here. Only its first 20 characters are sent in
                            ' the subscriber searches, and the control row stores the CUPS from
                            ' the grid row instead.
                            cups = dsObj_Factura("cups")

                            ' Subscribers are matched on the first 20 characters of the CUPS
                            ' on both sides. Among active ('Alta') subscribers of the company,
                            ' the lowest CodAbonado wins.
                            Dim selT1 As String = "Select Abonados.CodAbonado,Abonados.AcFactura,Abonados.PeriodoFacturacion,Periodos.meses,Abonados.TarifaPeaje,isnull(Abonados.EmpPeaje,0) as EmpPeaje,Abonados.acfactura " + _
                               ",Abonados.NombreAbonado,Abonados.Domicilio,Domicilios.NombreCalle,Abonados.NumDomicilio,Abonados.Ciudad,Ciudades.[texto-ciudad],Abonados.cnae,Abonados.poliza" + _
                               ",Abonados.CentroTransformacion,Abonados.Circuito,Abonados.Modo,Abonados.extnumerodomici1,Abonados.NCC_ACTI,Abonados.N_CC_REAC,Abonados.Cteacti,Abonados.Cte_Reac,Abonados.MAXISN,Abonados.CTE_MAXI,Abonados.DistriPostal,Abonados.cups,abonados.ampextension1" + _
                               ", Abonados.SinConsumo from ((Abonados left join Periodos on Abonados.empresa=Periodos.empresa and Abonados.PeriodoFacturacion=Periodos.Tipo) " + _
                               "left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.Ciudad and Abonados.Domicilio=Domicilios.Codigo) " + _
                               "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.Ciudad=Ciudades.Codigo" + _
                               " where Abonados.empresa=" & CodigoEmpresa & " and left(Abonados.cups, 20) =@cups and Abonados.CondAbo='Alta' order by CodAbonado"

                            cmd = New SqlCommand(selT1, db)
                            ' Substring(0, 20) throws when the CUPS in the XML has fewer than
                            ' 20 characters. The outer handler then ends the whole run.
                            cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups.Substring(0, 20)
                            adp = New SqlDataAdapter(cmd)
                            cmdb = New SqlCommandBuilder(adp)
                            Dim dtT1 As New DataTable
                            ' dtT1 carries every subscriber field that is copied to the receipt,
                            ' the toll invoice and the readings. Only its first row is ever read.
                            adp.Fill(dtT1)

                            ' When no active subscriber is found, the search is repeated over
                            ' all subscribers whatever their condition, most recent FechaBaja
                            ' first.
                            If dtT1.Rows.Count = 0 Then
                                ' Reset drops both rows and columns, so the second Fill rebuilds
                                ' the schema from the new query instead of merging into the old
                                ' one.
                                dtT1.Reset()
                                adp.Dispose()

                                selT1 = "Select Abonados.CodAbonado,Abonados.AcFactura,Abonados.PeriodoFacturacion,Periodos.meses,Abonados.TarifaPeaje,isnull(Abonados.EmpPeaje,0) as EmpPeaje,Abonados.acfactura " + _
                               ",Abonados.NombreAbonado,Abonados.Domicilio,Domicilios.NombreCalle,Abonados.NumDomicilio,Abonados.Ciudad,Ciudades.[texto-ciudad],Abonados.cnae,Abonados.poliza" + _
                               ",Abonados.CentroTransformacion,Abonados.Circuito,Abonados.Modo,Abonados.extnumerodomici1,Abonados.NCC_ACTI,Abonados.N_CC_REAC,Abonados.Cteacti,Abonados.Cte_Reac,Abonados.MAXISN,Abonados.CTE_MAXI,Abonados.DistriPostal,Abonados.cups,abonados.ampextension1" + _
                                   ", Abonados.SinConsumo from ((Abonados left join Periodos on Abonados.empresa=Periodos.empresa and Abonados.PeriodoFacturacion=Periodos.Tipo) " + _
                                   "left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.Ciudad and Abonados.Domicilio=Domicilios.Codigo) " + _
                                   "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.Ciudad=Ciudades.Codigo" + _
                                   " where Abonados.empresa=" & CodigoEmpresa & " and left(Abonados.cups, 20) =@cups order by Abonados.FechaBaja desc"

                                cmd = New SqlCommand(selT1, db)
                                ' The same 20-character prefix is searched without the 'Alta'
                                ' condition.
                                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups.Substring(0, 20)
                                adp = New SqlDataAdapter(cmd)
                                cmdb = New SqlCommandBuilder(adp)
                                ' Example: a CUPS whose only subscriber is no longer active is
                                ' found here. Among several matches, the one with the latest
                                ' FechaBaja comes first, and rows with a NULL FechaBaja sort last
                                ' in SQL Server's descending order.
                                adp.Fill(dtT1)
                            End If


                            If dtT1.Rows.Count = 0 Then
                                MessageBox.Show("No se encontró ningún abonado con ese CUPS", "Welnerio")
                                ' Exit Sub ends the whole run, not just this invoice. Later
                                ' grid rows are left as they are, the grid is not reloaded and
                                ' no completion message is shown. Continue For is used
                                ' elsewhere when only one invoice must be skipped.
                                Exit Sub
                            End If

                            ' CodAbonado is the subscriber key for Contadores, the receipt's
                            ' Cliente and CodAbonado, the canon assignment, the readings and the
                            ' extra lines.
                            CodAbonado = dtT1.Rows(0)("codAbonado")
                            If dtT1.Rows(0)("PeriodoFacturacion").ToString <> "" Then
                                ' If PeriodoFacturacion is set but Periodos has no matching row,
                                ' the left join gives a NULL meses. Assigning that to a Long
                                ' throws, and the run ends.
                                meses = dtT1.Rows(0)("Meses")
                            Else
                                MessageBox.Show("El cliente con código " & CodAbonado & " no tiene asignado un periodo de facturación.", "Welnerio")
                                ' Without a billing period the invoice is skipped and stays
                                ' Abierto. meses comes from the Periodos join and is used only
                                ' by the 45-day check. The period rollover further down reads
                                ' Meses from dtT1 again.
                                Continue For
                            End If

                            Dim dtCanonIRC As New DataTable

                            ' Only the first BOE row is used, for FechaBoeFra and boe.
                            fechaBoe = CType(ds_boe(0).Item("fecboe"), Date)

                            ' aparato and numseriemedidor come from the first meter.
                            ' numSerieMedidor1 decides further down whether the serial is
                            ' checked against Contadores.
                            numSerieMedidor1 = medidor(0).Item("aparato")

                            ' This is the meter's serial as text. The serial check and the
                            ' Contadores insert read numseriemedidor straight from medidor, not
                            ' from this variable.
                            numSerieMedidor2 = medidor(0).Item("numseriemedidor")
                            Try
                                ' nif becomes the receipt's NIF. A missing numdocumento, or one
                                ' holding DBNull, leaves it empty.
                                nif = dsObj_Factura("numdocumento")
                            Catch ex As Exception
                                nif = ""
                            End Try

                            ' Base and rate come from the first 0007 concept, and the tax
                            ' amount from the first 0008 concept; later rows with those codes
                            ' are ignored. IVA1 is an Integer, so a fractional rate is rounded
                            ' when it is assigned.
                            ImporteTotal = dsObj_Factura("importetotal").ToString.Replace(".", ",")
                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0007" Then
                                    ' Only the first 0007 concept is read. A second 0007 row, for
                                    ' another tax rate, is not summed into BaseImponible.
                                    BaseImponible = row3.Item("importe").ToString.Replace(".", ",")
                                    ' Example: "21.00" becomes "21,00", and IVA1 is 21. A rate of
                                    ' "10.5" is rounded to even when it is assigned to the
                                    ' Integer, giving 10.
                                    IVA1 = row3.Item("porcentajeimpcto").ToString.Replace(".", ",")
                                    Exit For
                                End If
                            Next
                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0008" Then
                                    ' Like the base, only the first 0008 amount is kept.
                                    CuotaIva = row3.Item("importe").ToString.Replace(".", ",")
                                    Exit For

                                End If
                            Next

                            If IVA1 = 0 And BaseImponible = 0 And CuotaIva = 0 Then
                                ' When neither a 0007 nor a 0008 row was found, the second tax
                                ' group moves into the first, the third into the second, and the
                                ' third is cleared.
                                IVA1 = IVAAux2
                                BaseImponible = BaseAux2
                                CuotaIva = CuotaAux2
                                IVAAux2 = IVAAux3
                                BaseAux2 = BaseAux3
                                CuotaAux2 = CuotaAux3
                                IVAAux3 = 0
                                BaseAux3 = 0
                                CuotaAux3 = 0
                            End If

                            ' When there is neither a 0007 base nor a 0008 tax amount, the
                            ' whole total is treated as the base at 0 % IVA.
                            If BaseImponible = 0 And CuotaIva = 0 Then
                                IVA1 = 0
                                ' Example: an invoice with no 0007 or 0008 concept and a total of
                                ' 50 gets BaseImponible 50 and IVA1 0. Since Cuota1 is then 0,
                                ' Base2 comes out as 0.
                                BaseImponible = ImporteTotal

                            End If

                            ' IVA and IVA1 hold the same rate from here on. The receipt stores
                            ' IVA1 in Iva and IVA in Iva1, and IVA2 stays 0.
                            IVA = IVA1
                            Cuota1 = CuotaIva
                            Base1 = BaseImponible
                            ' Base2 keeps whatever the total has beyond base plus tax. For
                            ' example, a total of 121,50 with Base1 100 and Cuota1 21 gives
                            ' Base2 0,50.
                            Base2 = ImporteTotal - (Base1 + Cuota1)

                            Dim AB As String = ""
                            Dim AcFactura As Integer = dtT1(0)("AcFactura")

                            Dim Lect1Ant As String = "0"
                            Dim Lect1Act As String = "0"
                            Dim consumoT1 As String = "0"
                            ' ImporteAlquiler copies alqReac after the 0003 sum is complete, so
                            ' the toll invoice and the receipt carry the same rental amount.
                            Dim ImporteAlquiler As Double = alqReac
                            ' This is cleared for each invoice before any meter block can set it.
                            ' A serial from the previous invoice never reaches this invoice's
                            ' Texto.
                            textoSegundoAparato = ""

                            ' With one meter, the readings and consumption come from the last
                            ' numerator row. The meter's ajuste is added once for every
                            ' numerator row.
                            If medidor.Count = 1 Then

                                ' Example: a meter whose numerators read 100 to 150 and then 200
                                ' to 260 ends with Lect1Ant 200, Lect1Act 260 and consumption 60.
                                ' Each row overwrites the one before.
                                For Each row2 As DataRow In ds_numerador

                                    Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                    ' The text is converted when it is assigned to the Double,
                                    ' with the current culture. Lect1Ant itself keeps the text
                                    ' form.
                                    lectura_activa_ant = Lect1Ant
                                    Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                    lectura_activa_act = Lect1Act
                                    consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                    consumo_activa = consumoT1

                                    If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                        ' Example: ajuste "2.5" on a meter with three numerator
                                        ' rows adds 7,5. A blank ajuste adds 0, which keeps CDbl
                                        ' from throwing on an empty string.
                                        ajuste += If(Trim(medidor(0).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(0).Item("ajuste").ToString.Replace(".", ",")), 0)
                                    End If

                                Next
                            End If

                            ' Two meters. If both carry the same serial and both reading dates
                            ' differ, they are consecutive periods of one device: the reading
                            ' window runs from the earlier start to the later end. Otherwise
                            ' both are read over the same period. The list with zero readings,
                            ' or list 1 when the consumptions differ, is then taken as the
                            ' additional one, and its consumption goes to contadorActiva.
                            If medidor.Count = 2 Then

                                ' mayor1 names the list that supplies the readings, and mayor2 the
                                ' list that supplies contadorActiva. Both default to list 0.
                                Dim mayor1 As Integer = 0
                                Dim mayor2 As Integer = 0
                                ' igual stays True unless the two meters read different dates at
                                ' both ends. It chooses between same-period handling and
                                ' consecutive-period handling further down.
                                Dim igual As Boolean = True
                                ' encontrado records whether ds_numerador itself held list-1 rows.
                                ' It is set only in the equal-dates branches.
                                Dim encontrado As Boolean = False

                                ' ns holds the list-1 numerator rows of the whole document,
                                ' not only those of the first meter. It is searched when
                                ' ds_numerador has no rows for the list being looked for.
                                Dim ns() As DataRow = Documento.Tables("numerador").Select("listanumeradores_Id=" & 1)

                                ' The serials are XML text, so this is an exact string comparison.
                                ' Here "000123" and "123" count as different meters, unlike in the
                                ' Contadores check later.
                                If medidor(0).Item("numseriemedidor") = medidor(1).Item("numseriemedidor") Then
                                    ' Example: meters that share the start date but end on
                                    ' different days keep igual True, and are treated as two
                                    ' readings of one period.
                                    If medidor(0).Item("feclecant") <> medidor(1).Item("feclecant") And medidor(0).Item("feclecact") <> medidor(1).Item("feclecact") Then
                                        igual = False
                                        medidorPosterior = 0
                                        medidorAnterior = 0

                                        ' medidorAnterior becomes the index whose feclecant is
                                        ' earlier, and medidorPosterior the later one. Both
                                        ' start at 0, and the surrounding test makes the start
                                        ' dates differ, so exactly one of them is moved to 1.
                                        If medidor(0).Item("feclecant") > medidor(1).Item("feclecant") Then
                                            ' feclecant values are strings here. With dates
                                            ' written as yyyy-MM-dd, the text order matches the
                                            ' date order.
                                            medidorAnterior = 1
                                        End If
                                        If medidor(0).Item("feclecant") < medidor(1).Item("feclecant") Then
                                            medidorPosterior = 1
                                        End If
                                    Else
                                        ' These totals are Long, so each addition is rounded to a
                                        ' whole number. They only choose the lists and are never
                                        ' stored.
                                        Dim consumoTotal1 As Long = 0
                                        Dim consumoTotal2 As Long = 0
                                        Dim Lecturaant1 As Long = 0
                                        Dim Lecturaant2 As Long = 0
                                        Dim Lecturaact1 As Long = 0
                                        Dim Lecturaact2 As Long = 0

                                        For Each row2 As DataRow In ds_numerador
                                            ' ds_numerador holds only the rows of the first
                                            ' meter's list, so this loop finds rows only when that
                                            ' list's id is 0.
                                            If row2("listanumeradores_Id") = 0 Then
                                                consumoTotal1 += row2("consumo").ToString.Replace(".", ",")
                                                Lecturaant1 += row2("lectant").ToString.Replace(".", ",")
                                                Lecturaact1 += row2("lecact").ToString.Replace(".", ",")
                                            End If
                                        Next

                                        encontrado = False
                                        For Each row2 As DataRow In ds_numerador
                                            ' Example: when the first meter's list has id 0, no
                                            ' row here has id 1. encontrado stays False, and list
                                            ' 1 is summed from ns instead.
                                            If row2("listanumeradores_Id") = 1 Then
                                                encontrado = True
                                                consumoTotal2 += row2("consumo").ToString.Replace(".", ",")
                                                Lecturaant2 += row2("lectant").ToString.Replace(".", ",")
                                                Lecturaact2 += row2("lecact").ToString.Replace(".", ",")
                                            End If
                                        Next
                                        If Not encontrado Then
                                            For Each row2 As DataRow In ns
                                                If row2("listanumeradores_Id") = 1 Then
                                                    consumoTotal2 += row2("consumo").ToString.Replace(".", ",")
                                                    Lecturaant2 += row2("lectant").ToString.Replace(".", ",")
                                                    Lecturaact2 += row2("lecact").ToString.Replace(".", ",")
                                                End If
                                            Next
                                        End If

                                        ' Later tests override earlier ones, so differing
                                        ' consumption wins over the zero-reading tests. When
                                        ' no test matches, mayor1 and mayor2 both stay 0 and
                                        ' the same list feeds both the readings and
                                        ' contadorActiva.
                                        If Lecturaact1 = 0 And Lecturaant1 = 0 Then
                                            mayor1 = 1
                                            mayor2 = 0
                                        End If
                                        If Lecturaact2 = 0 And Lecturaant2 = 0 Then
                                            mayor1 = 0
                                            mayor2 = 1
                                        End If

                                        ' Example: list 0 with zero readings and list 1 with
                                        ' consumption 300, with list 0 also at 300, gives mayor1 1
                                        ' and mayor2 0. If list 1 consumed 250 instead, the
                                        ' consumptions differ and the result is mayor1 0 and
                                        ' mayor2 1, whatever the readings.
                                        If consumoTotal1 <> consumoTotal2 Then
                                            mayor1 = 0
                                            mayor2 = 1
                                        End If
                                    End If
                                Else
                                    ' When the serials differ, the second serial is kept to
                                    ' label the extra consumption line as a second device.
                                    textoSegundoAparato = medidor(1).Item("numseriemedidor")

                                    If medidor(0).Item("feclecant") <> medidor(1).Item("feclecant") And medidor(0).Item("feclecact") <> medidor(1).Item("feclecact") Then
                                        igual = False
                                        medidorPosterior = 0
                                        medidorAnterior = 0

                                        ' These are the same start-date ordering rules as in the
                                        ' equal-serial branch.
                                        If medidor(0).Item("feclecant") > medidor(1).Item("feclecant") Then
                                            medidorAnterior = 1
                                        End If
                                        If medidor(0).Item("feclecant") < medidor(1).Item("feclecant") Then
                                            medidorPosterior = 1
                                        End If
                                    Else

                                        ' These are Long totals as well. They only decide which
                                        ' list is additional and are not stored.
                                        Dim Numconsumoa1 As Long = 0
                                        Dim Numconsumoa2 As Long = 0
                                        Dim Numlectant1 As Long = 0
                                        Dim Numlectant2 As Long = 0
                                        Dim Numlectact1 As Long = 0
                                        Dim Numlectact2 As Long = 0

                                        For Each row2 As DataRow In ds_numerador
                                            If row2("listanumeradores_Id") = 0 Then
                                                Numconsumoa1 += row2("consumo").ToString.Replace(".", ",")
                                                Numlectant1 += row2("lectant").ToString.Replace(".", ",")
                                                Numlectact1 += row2("lecact").ToString.Replace(".", ",")
                                            End If
                                        Next

                                        encontrado = False
                                        For Each row2 As DataRow In ds_numerador
                                            If row2("listanumeradores_Id") = 1 Then
                                                encontrado = True
                                                Numconsumoa2 += row2("consumo").ToString.Replace(".", ",")
                                                Numlectant2 += row2("lectant").ToString.Replace(".", ",")
                                                Numlectact2 += row2("lecact").ToString.Replace(".", ",")
                                            End If
                                        Next
                                        ' ns is searched only when the first meter's list carried
                                        ' no list-1 rows.
                                        If Not encontrado Then
                                            For Each row2 As DataRow In ns
                                                If row2("listanumeradores_Id") = 1 Then
                                                    medidorPosterior = 2
                                                    Numconsumoa2 += row2("consumo").ToString.Replace(".", ",")
                                                    Numlectant2 += row2("lectant").ToString.Replace(".", ",")
                                                    Numlectact2 += row2("lecact").ToString.Replace(".", ",")
                                                End If
                                            Next
                                        End If

                                        If Numlectact1 = 0 And Numlectant1 = 0 Then
                                            mayor1 = 1
                                            mayor2 = 0
                                        End If
                                        If Numlectact2 = 0 And Numlectant2 = 0 Then
                                            mayor1 = 0
                                            mayor2 = 1
                                        End If

                                        ' Differing consumption wins over both zero-reading tests,
                                        ' because it is checked last.
                                        If Numconsumoa1 <> Numconsumoa2 Then
                                            mayor1 = 0
                                            mayor2 = 1
                                        End If
                                    End If
                                End If

                                ' Same period: the previous and current readings, and
                                ' consumo_activa, come from list mayor1. List mayor2 supplies
                                ' the additional consumption, conversion factor, kWh and
                                ' adjustment.
                                If igual Then
                                    ' The loop keeps the last matching row, so with several
                                    ' numerators in list mayor1 the readings come from the last
                                    ' one.
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = mayor1 Then
                                            Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                            lectura_activa_ant = Lect1Ant
                                            Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                            lectura_activa_act = Lect1Act
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            consumo_activa = consumoT1

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                ' The adjustment is read from meter mayor1, the
                                                ' meter at the same position as the list that
                                                ' supplied the readings.
                                                ajuste += If(Trim(medidor(mayor1).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(mayor1).Item("ajuste").ToString.Replace(".", ",")), 0)
                                            End If
                                        End If
                                    Next

                                    ' encontrado is True only when ds_numerador held list-1
                                    ' rows. Otherwise list mayor2 is looked up in ns.
                                    If encontrado Then
                                        ' ds_numerador holds list-1 rows in this case, so list
                                        ' mayor2 is read from it directly.
                                        For Each row2 As DataRow In ds_numerador
                                            If row2("listanumeradores_Id") = mayor2 Then
                                                consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                                ' With two meters, contadorActiva takes the
                                                ' consumption of the last matching row. With three
                                                ' or four meters, it accumulates.
                                                contadorActiva = consumoT1
                                                Try
                                                    ' A missing factorconver column or an empty value
                                                    ' makes the conversion throw. The empty Catch leaves
                                                    ' factor_conversion at its previous value, which is
                                                    ' 0 if nothing has been read yet.
                                                    factor_conversion = medidor(mayor2).Item("factorconver").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' Example: two matching numerator rows on a meter
                                                    ' with consumokwh 500 give kwh 1000, since the
                                                    ' meter's value is added once per row.
                                                    kwh += medidor(mayor2).Item("consumokwh").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try

                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    ajuste += If(Trim(medidor(mayor2).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(mayor2).Item("ajuste").ToString.Replace(".", ",")), 0)
                                                End If
                                            End If
                                        Next
                                    Else

                                        ' ns holds list-1 rows only. When mayor2 is 0 this loop
                                        ' finds nothing, and contadorActiva, factor_conversion and
                                        ' kwh stay 0.
                                        For Each row2 As DataRow In ns
                                            If row2("listanumeradores_Id") = mayor2 Then
                                                consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                                contadorActiva = consumoT1
                                                Try
                                                    factor_conversion = medidor(mayor2).Item("factorconver").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    kwh += medidor(mayor2).Item("consumokwh").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try

                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    ajuste += If(Trim(medidor(mayor2).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(mayor2).Item("ajuste").ToString.Replace(".", ",")), 0)
                                                End If
                                            End If
                                        Next
                                    End If
                                Else

                                    ' Consecutive periods: the window spans the earlier
                                    ' meter's start and the later meter's end. The previous
                                    ' reading comes from the earlier meter.
                                    fechaDesdeMcp = CType(medidor(medidorAnterior).Item("feclecant"), Date)
                                    ' The end date comes from the later meter, so the window
                                    ' covers both periods end to end.
                                    fechaHastaMcp = CType(medidor(medidorPosterior).Item("feclecact"), Date)

                                    ' ds_numerador only holds the first meter's list. The earlier
                                    ' period's readings are found here only when medidorAnterior
                                    ' equals that list's id.
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = medidorAnterior Then
                                            Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                            lectura_activa_ant = Lect1Ant
                                            Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                            lectura_activa_act = Lect1Act
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            consumo_activa = consumoT1

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                ' The earlier meter's adjustment is added once per
                                                ' matching numerator row.
                                                ajuste += If(Trim(medidor(medidorAnterior).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(medidorAnterior).Item("ajuste").ToString.Replace(".", ",")), 0)
                                            End If
                                        End If
                                    Next

                                    ' encontrado is never set on this path and keeps its
                                    ' default False, so the later period's numerators are
                                    ' always taken from ns.
                                    If encontrado Then
                                        For Each row2 As DataRow In ds_numerador
                                            If row2("listanumeradores_Id") = medidorPosterior Then
                                                consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                                contadorActiva = consumoT1
                                                Try
                                                    factor_conversion = medidor(medidorPosterior).Item("factorconver").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    kwh += medidor(medidorPosterior).Item("consumokwh").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try

                                                ' The current reading is replaced by the later
                                                ' period's reading, so Lect1Ant and Lect1Act span
                                                ' both periods. For example, 1000→1200 followed by
                                                ' 1200→1350 gives 1000→1350. consumo_activa keeps
                                                ' only the earlier 200, and the later 150 goes to
                                                ' contadorActiva.
                                                Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                                lectura_activa_act = Lect1Act

                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    ajuste += If(Trim(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")), 0)
                                                End If

                                            End If
                                        Next
                                    Else

                                        ' Example: when meter 0 is the earlier one,
                                        ' medidorPosterior is 1, and the list-1 rows in ns supply
                                        ' the later period. When meter 1 is the earlier one,
                                        ' medidorPosterior is 0, ns has no list-0 rows, and
                                        ' Lect1Act keeps the earlier meter's reading.
                                        For Each row2 As DataRow In ns
                                            If row2("listanumeradores_Id") = medidorPosterior Then
                                                consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                                contadorActiva = consumoT1
                                                Try
                                                    factor_conversion = medidor(medidorPosterior).Item("factorconver").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    kwh += medidor(medidorPosterior).Item("consumokwh").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try

                                                ' As in the ds_numerador branch, the later period's
                                                ' current reading replaces Lect1Act.
                                                Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                                lectura_activa_act = Lect1Act

                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    ajuste += If(Trim(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")), 0)
                                                End If

                                            End If
                                        Next
                                    End If
                                End If

                            End If


                            ' Three meters. Two of them are paired as indice1 and indice2, and
                            ' the third becomes indice3. The index order depends on which
                            ' serials match and which reading totals are zero. If no test
                            ' matches, all three indices stay 0.
                            If medidor.Count = 3 Then

                                ' These are Long totals, so fractional readings are rounded. They
                                ' decide the index layout, and after the re-sum they decide which
                                ' meter is actual.
                                Dim Numconsumo1 As Long = 0
                                Dim Numconsumo2 As Long = 0
                                Dim Numlectant1 As Long = 0
                                Dim Numlectant2 As Long = 0
                                Dim Numlectact1 As Long = 0
                                Dim Numlectact2 As Long = 0
                                Dim Numconsumo3 As Long = 0
                                Dim Numlectant3 As Long = 0
                                Dim Numlectact3 As Long = 0

                                ' All three indices default to 0, and the three tests below only
                                ' set them in pairs. When no zero-reading test matches, every list
                                ' lookup below reads list 0.
                                Dim indice1 As Integer = 0
                                Dim indice2 As Integer = 0
                                Dim indice3 As Integer = 0
                                ' indiceActual supplies the readings and consumo_activa.
                                ' indiceAdicional and indice3 both feed contadorActiva and kwh.
                                Dim indiceActual, indiceAdicional As Integer

                                ' As in the two-meter block, ds_numerador only holds rows of the
                                ' first meter's list, so only one of these three loops can find
                                ' rows.
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = 0 Then
                                        Numconsumo1 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant1 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact1 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = 1 Then
                                        Numconsumo2 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant2 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact2 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = 2 Then
                                        Numconsumo3 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant3 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact3 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next

                                ' In each branch, textoSegundoAparato gets the first serial
                                ' that differs from meter 0's.
                                If medidor(0).Item("numseriemedidor") = medidor(1).Item("numseriemedidor") Then
                                    If Numlectant1 = 0 And Numlectact1 = 0 Then
                                        ' Example: meters 0 and 1 share a serial and list 0 has
                                        ' zero readings. The result is indice1 1, indice2 2 and
                                        ' indice3 0, so meter 0's list moves to the third place.
                                        indice1 = 1
                                        indice2 = 2
                                        indice3 = 0
                                    ElseIf Numlectant2 = 0 And Numlectact2 = 0 Then
                                        indice1 = 0
                                        indice2 = 2
                                        indice3 = 1
                                    End If
                                    ' The label is set only when meter 2 carries another serial.
                                    ' With all three serials equal it stays empty.
                                    If medidor(0).Item("numseriemedidor") <> medidor(2).Item("numseriemedidor") Then
                                        textoSegundoAparato = medidor(2).Item("numseriemedidor")
                                    End If
                                ElseIf medidor(0).Item("numseriemedidor") = medidor(2).Item("numseriemedidor") Then
                                    ' Meters 0 and 2 share a serial here, so meter 1 is the one
                                    ' with the other serial.
                                    textoSegundoAparato = medidor(1).Item("numseriemedidor")
                                    If Numlectant1 = 0 And Numlectact1 = 0 Then
                                        indice1 = 2
                                        indice2 = 1
                                        indice3 = 0
                                    ElseIf Numlectant3 = 0 And Numlectact3 = 0 Then
                                        indice1 = 0
                                        indice2 = 1
                                        indice3 = 2
                                    End If
                                Else
                                    ' Neither meter 1 nor meter 2 shares meter 0's serial, and
                                    ' meter 1's serial becomes the label.
                                    textoSegundoAparato = medidor(1).Item("numseriemedidor")
                                    If Numlectant2 = 0 And Numlectact2 = 0 Then
                                        indice1 = 2
                                        indice2 = 0
                                        indice3 = 1
                                    ElseIf Numlectant3 = 0 And Numlectact3 = 0 Then
                                        indice1 = 1
                                        indice2 = 0
                                        indice3 = 2
                                    End If
                                End If

                                ' The totals are reset and summed again over the chosen
                                ' indices. indice3 is added into the second set, so
                                ' Numconsumo2 covers both indice2 and indice3.
                                Numconsumo1 = 0
                                Numconsumo2 = 0
                                Numlectant1 = 0
                                Numlectant2 = 0
                                Numlectact1 = 0
                                Numlectact2 = 0
                                Numconsumo3 = 0
                                Numlectant3 = 0
                                Numlectact3 = 0

                                ' Both start at indice1. If neither date test below changes them,
                                ' the same list feeds both the readings and contadorActiva.
                                indiceActual = indice1
                                indiceAdicional = indice1
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = indice1 Then
                                        Numconsumo1 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant1 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact1 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = indice2 Then
                                        Numconsumo2 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant2 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact2 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = indice3 Then
                                        ' Example: lists with consumptions 100, 40 and 60 at
                                        ' indices 0, 1 and 2 give Numconsumo1 100 and Numconsumo2
                                        ' 100. The pair then counts as equal consumption.
                                        Numconsumo2 += row2("consumo").ToString.Replace(".", ",")
                                        Numlectant2 += row2("lectant").ToString.Replace(".", ",")
                                        Numlectact2 += row2("lecact").ToString.Replace(".", ",")
                                    End If
                                Next

                                Dim mayorFeclect1, mayorFeclect2 As Object
                                ' Pair with equal dates: when the consumptions match, the list
                                ' with zero readings becomes the additional one; when they
                                ' differ, indice1 is the actual one. Pair with different
                                ' dates: the meter with the later feclecact is the actual one.
                                If medidor(indice1).Item("feclecant") = medidor(indice2).Item("feclecant") And medidor(indice1).Item("feclecact") = medidor(indice2).Item("feclecact") Then
                                    ' With equal consumption, the zero-reading test on the second
                                    ' set runs last, so it wins when both sets read zero.
                                    If Numconsumo1 = Numconsumo2 Then
                                        If Numlectact1 = 0 And Numlectant1 = 0 Then
                                            indiceActual = indice2
                                            indiceAdicional = indice1
                                        End If
                                        If Numlectact2 = 0 And Numlectant2 = 0 Then
                                            indiceActual = indice1
                                            indiceAdicional = indice2
                                        End If
                                    End If
                                    If Numconsumo1 <> Numconsumo2 Then
                                        indiceActual = indice1
                                        indiceAdicional = indice2
                                    End If

                                Else

                                    ' mayorFeclect values are the raw XML strings, so the
                                    ' later-date test is a text comparison.
                                    mayorFeclect1 = medidor(indice1)("feclecact")
                                    mayorFeclect2 = medidor(indice2)("feclecact")

                                    ' A later end date on indice2 makes it the actual meter. Equal
                                    ' end dates keep indice1 as actual.
                                    If mayorFeclect2 > mayorFeclect1 Then
                                        indiceActual = indice2
                                        indiceAdicional = indice1
                                    Else
                                        indiceActual = indice1
                                        indiceAdicional = indice2
                                    End If
                                End If

                                ' The readings and consumo_activa come from indiceActual only.
                                ' The adjustment of that meter is added once per matching
                                ' numerator row.
                                For Each row2 As DataRow In ds_numerador
                                    ' Only the last matching row's readings remain, because each
                                    ' row overwrites the previous one.
                                    If row2("listanumeradores_Id") = indiceActual Then

                                        Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                        lectura_activa_ant = Lect1Ant
                                        Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                        lectura_activa_act = Lect1Act
                                        consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                        consumo_activa = consumoT1

                                        If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                            ajuste += If(Trim(medidor(indiceActual).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(indiceActual).Item("ajuste").ToString.Replace(".", ",")), 0)
                                        End If

                                    End If
                                Next
                                ' The additional list and indice3 both add their consumption
                                ' to contadorActiva and their kWh to kwh. factor_conversion
                                ' keeps the value of the last meter read.
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = indiceAdicional Then

                                        consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                        ' Unlike the two-meter layout, this adds. Several rows in
                                        ' the additional list sum into contadorActiva.
                                        contadorActiva += consumoT1
                                        Try
                                            ' The same empty Catch as elsewhere: a missing or
                                            ' blank factor keeps the value read before.
                                            factor_conversion = medidor(indiceAdicional).Item("factorconver").ToString.Replace(".", ",")
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            kwh += medidor(indiceAdicional).Item("consumokwh").ToString.Replace(".", ",")
                                        Catch ex As Exception
                                        End Try

                                        If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                            ajuste += If(Trim(medidor(indiceAdicional).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(indiceAdicional).Item("ajuste").ToString.Replace(".", ",")), 0)
                                        End If

                                    End If
                                Next
                                For Each row2 As DataRow In ds_numerador
                                    If row2("listanumeradores_Id") = indice3 Then

                                        consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                        ' indice3 adds on top of indiceAdicional. When both are
                                        ' the same list, its consumption is counted twice.
                                        contadorActiva += consumoT1
                                        Try
                                            factor_conversion = medidor(indice3).Item("factorconver").ToString.Replace(".", ",")
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            kwh += medidor(indice3).Item("consumokwh").ToString.Replace(".", ",")
                                        Catch ex As Exception
                                        End Try

                                        If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                            ajuste += If(Trim(medidor(indice3).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(indice3).Item("ajuste").ToString.Replace(".", ",")), 0)
                                        End If

                                    End If
                                Next

                            End If


                            ' Four meters are handled as two pairs, 0/1 and 2/3. A pair with
                            ' equal dates is one period read twice. Otherwise its consumption
                            ' is collected separately.
                            If medidor.Count = 4 Then

                                ' textoSegundoAparato is the first of meters 1 to 3 whose
                                ' serial differs from meter 0's.
                                If medidor(0).Item("numseriemedidor") <> medidor(1).Item("numseriemedidor") Then
                                    ' Only the first differing serial among meters 1 to 3 is kept
                                    ' for the label.
                                    textoSegundoAparato = medidor(1).Item("numseriemedidor")
                                ElseIf medidor(0).Item("numseriemedidor") <> medidor(2).Item("numseriemedidor") Then
                                    textoSegundoAparato = medidor(2).Item("numseriemedidor")
                                ElseIf medidor(0).Item("numseriemedidor") <> medidor(3).Item("numseriemedidor") Then
                                    textoSegundoAparato = medidor(3).Item("numseriemedidor")
                                End If

                                ' The pair 0/1 decides the readings. The pair 2/3 is handled after
                                ' it and can only add consumption or extend the window.
                                If medidor(0).Item("feclecant") = medidor(1).Item("feclecant") And medidor(0).Item("feclecact") = medidor(1).Item("feclecact") Then

                                    Dim consumoA As Long = 0
                                    Dim consumoB As Long = 0
                                    Dim lectantA As Long = 0
                                    Dim lectantB As Long = 0
                                    Dim lectactA As Long = 0
                                    Dim lectactB As Long = 0
                                    Dim principal As Integer = 0
                                    Dim adicional As Integer = 0
                                    ' sumarAdicional becomes True only when the two lists of the
                                    ' pair disagree on consumption.
                                    Dim sumarAdicional As Boolean = False

                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 0 Then
                                            ' These are Long totals again, rounded to whole
                                            ' numbers and used only to choose the lists.
                                            consumoA += row2("consumo").ToString.Replace(".", ",")
                                            lectantA += row2("lectant").ToString.Replace(".", ",")
                                            lectactA += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next

                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 1 Then
                                            consumoB += row2("consumo").ToString.Replace(".", ",")
                                            lectantB += row2("lectant").ToString.Replace(".", ",")
                                            lectactB += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next

                                    ' Equal consumptions: the list with zero readings becomes
                                    ' the additional one and is not added, because
                                    ' sumarAdicional stays False. Different consumptions: list
                                    ' 1 is the additional one and is added to contadorActiva.
                                    If consumoA = consumoB Then
                                        ' Example: lists 0 and 1 both consume 80, and list 0 reads
                                        ' zero. List 1 becomes principal and list 0 is dropped.
                                        If lectactA = 0 And lectantA = 0 Then
                                            principal = 1
                                            adicional = 0
                                        End If
                                        If lectactB = 0 And lectantB = 0 Then
                                            principal = 0
                                            adicional = 1
                                        End If
                                    Else
                                        principal = 0
                                        adicional = 1
                                        ' With different consumptions, list 1's consumption is
                                        ' added as additional, on top of list 0's readings.
                                        sumarAdicional = True
                                    End If

                                    For Each row2 As DataRow In ds_numerador
                                        ' The principal list sets Lect1Ant, Lect1Act and
                                        ' consumo_activa. The last matching row wins.
                                        If row2("listanumeradores_Id") = principal Then
                                            Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                            lectura_activa_ant = Lect1Ant
                                            Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                            lectura_activa_act = Lect1Act
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            consumo_activa = consumoT1

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                ajuste += If(Trim(medidor(principal).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(principal).Item("ajuste").ToString.Replace(".", ",")), 0)
                                            End If
                                        End If
                                    Next

                                    ' When the pair agrees on consumption, the additional list
                                    ' adds nothing, so the same consumption read twice is counted
                                    ' once.
                                    If sumarAdicional Then
                                        For Each row2 As DataRow In ds_numerador
                                            If row2("listanumeradores_Id") = adicional Then
                                                consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                                contadorActiva += consumoT1
                                                Try
                                                    factor_conversion = medidor(adicional).Item("factorconver").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    kwh += medidor(adicional).Item("consumokwh").ToString.Replace(".", ",")
                                                Catch ex As Exception
                                                End Try

                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    ajuste += If(Trim(medidor(adicional).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(adicional).Item("ajuste").ToString.Replace(".", ",")), 0)
                                                End If
                                            End If
                                        Next
                                    End If
                                Else

                                    ' Meters 0 and 1 read different dates: list 1 only adds to
                                    ' contadorActiva, and the readings stay as set by earlier
                                    ' steps.
                                    For Each row2 As DataRow In ds_numerador
                                        ' When meters 0 and 1 read different dates, list 1 only
                                        ' adds its consumption and kWh. Lect1Ant and Lect1Act are
                                        ' not set in this block.
                                        If row2("listanumeradores_Id") = 1 Then
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            contadorActiva += consumoT1
                                            Try
                                                factor_conversion = medidor(1).Item("factorconver").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                kwh += medidor(1).Item("consumokwh").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                If Trim(medidor(1).Item("ajuste").ToString.Replace(".", ",")) <> "" Then
                                                    ' The text is added to the Double directly, which
                                                    ' gives the same value as the CDbl form used in the
                                                    ' other branches.
                                                    ajuste += medidor(1).Item("ajuste").ToString.Replace(".", ",")
                                                Else
                                                    ajuste += 0
                                                End If

                                            End If

                                        End If
                                    Next
                                End If

                                ' When meters 0 and 2 share dates, lists 2 and 3 are added to
                                ' contadorActiva. Otherwise the pairs 0/1 and 2/3 are treated
                                ' as consecutive periods.
                                If medidor(0).Item("feclecant") = medidor(2).Item("feclecant") And medidor(0).Item("feclecact") = medidor(2).Item("feclecact") Then
                                    ' Lists 2 and 3 are both added, one after the other. Even a
                                    ' pair that repeats the same consumption is counted twice
                                    ' here.
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 2 Then
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            contadorActiva += consumoT1
                                            Try
                                                factor_conversion = medidor(2).Item("factorconver").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                kwh += medidor(2).Item("consumokwh").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                If Trim(medidor(2).Item("ajuste").ToString.Replace(".", ",")) <> "" Then
                                                    ajuste += medidor(2).Item("ajuste").ToString.Replace(".", ",")
                                                Else
                                                    ajuste += 0
                                                End If

                                            End If

                                        End If
                                    Next
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 3 Then
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            contadorActiva += consumoT1
                                            Try
                                                factor_conversion = medidor(3).Item("factorconver").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                kwh += medidor(3).Item("consumokwh").ToString.Replace(".", ",")
                                            Catch ex As Exception
                                            End Try

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                If Trim(medidor(3).Item("ajuste").ToString.Replace(".", ",")) <> "" Then
                                                    ajuste += medidor(3).Item("ajuste").ToString.Replace(".", ",")
                                                Else
                                                    ajuste += 0
                                                End If

                                            End If

                                        End If
                                    Next

                                Else
                                    ' Each total is a Long and is rounded on every addition.
                                    Dim consumoTot1 As Long = 0
                                    Dim consumoTot2 As Long = 0
                                    Dim Lectant1 As Long = 0
                                    Dim Lectant2 As Long = 0
                                    Dim Lectact1 As Long = 0
                                    Dim Lectact2 As Long = 0
                                    Dim consumoTot3 As Long = 0
                                    Dim consumoTot4 As Long = 0
                                    Dim Lectant3 As Long = 0
                                    Dim Lectant4 As Long = 0
                                    Dim Lectact3 As Long = 0
                                    Dim Lectact4 As Long = 0

                                    ' principal1 defaults to the first list of pair 0/1, and
                                    ' principal2 to the first list of pair 2/3.
                                    Dim principal1 As Integer = 0
                                    Dim principal2 As Integer = 2

                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 0 Then
                                            consumoTot1 += row2("consumo").ToString.Replace(".", ",")
                                            Lectant1 += row2("lectant").ToString.Replace(".", ",")
                                            Lectact1 += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 1 Then
                                            consumoTot2 += row2("consumo").ToString.Replace(".", ",")
                                            Lectant2 += row2("lectant").ToString.Replace(".", ",")
                                            Lectact2 += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 2 Then
                                            consumoTot3 += row2("consumo").ToString.Replace(".", ",")
                                            Lectant3 += row2("lectant").ToString.Replace(".", ",")
                                            Lectact3 += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = 3 Then
                                            consumoTot4 += row2("consumo").ToString.Replace(".", ",")
                                            Lectant4 += row2("lectant").ToString.Replace(".", ",")
                                            Lectact4 += row2("lecact").ToString.Replace(".", ",")
                                        End If
                                    Next

                                    ' Within each pair, the list with zero readings is
                                    ' dropped. principal1 defaults to 0 and principal2 to 2.
                                    If consumoTot1 = consumoTot2 Then
                                        ' Example: when both lists of the first pair read zero
                                        ' with equal consumption, the second test runs last and
                                        ' principal1 stays 0.
                                        If Lectact1 = 0 And Lectant1 = 0 Then principal1 = 1
                                        If Lectact2 = 0 And Lectant2 = 0 Then principal1 = 0
                                    End If
                                    If consumoTot3 = consumoTot4 Then
                                        ' The same rule is applied to the second pair, choosing
                                        ' between lists 2 and 3.
                                        If Lectact3 = 0 And Lectant3 = 0 Then principal2 = 3
                                        If Lectact4 = 0 And Lectant4 = 0 Then principal2 = 2
                                    End If

                                    ' The two periods are ordered by start date, as with two
                                    ' meters, and the consumption of both adds into
                                    ' consumo_activa. For example, 120 in the earlier period
                                    ' and 80 in the later one give 200, with Lect1Ant from the
                                    ' earlier and Lect1Act from the later.
                                    medidorPosterior = principal1
                                    ' Both start at principal1. Equal start dates leave them both
                                    ' there.
                                    medidorAnterior = principal1
                                    ' With distinct start dates exactly one of these two tests
                                    ' moves its index, so the earlier and later periods end up on
                                    ' different pairs.
                                    If medidor(principal1).Item("feclecant") > medidor(principal2).Item("feclecant") Then medidorAnterior = principal2
                                    If medidor(principal1).Item("feclecant") < medidor(principal2).Item("feclecant") Then medidorPosterior = principal2

                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = medidorAnterior Then
                                            ' Only the previous reading is taken from the earlier
                                            ' period. Its consumption starts consumo_activa.
                                            Lect1Ant = row2("lectant").ToString.Replace(".", ",")
                                            lectura_activa_ant = Lect1Ant
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            consumo_activa = consumoT1

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                ajuste += If(Trim(medidor(medidorAnterior).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(medidorAnterior).Item("ajuste").ToString.Replace(".", ",")), 0)
                                            End If
                                        End If
                                    Next
                                    For Each row2 As DataRow In ds_numerador
                                        If row2("listanumeradores_Id") = medidorPosterior Then
                                            Lect1Act = row2("lecact").ToString.Replace(".", ",")
                                            lectura_activa_act = Lect1Act
                                            consumoT1 = row2("consumo").ToString.Replace(".", ",")
                                            ' The later period adds its consumption rather than
                                            ' replacing it, and supplies the current reading.
                                            consumo_activa += consumoT1

                                            If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                ajuste += If(Trim(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")) <> "", CDbl(medidor(medidorPosterior).Item("ajuste").ToString.Replace(".", ",")), 0)
                                            End If
                                        End If
                                    Next

                                End If

                            End If


                            ' CrearContador decides, per company, whether a Contadores row is
                            ' created for a subscriber that has none. An existing row is never
                            ' changed here.
                            If CrearContador(CodigoEmpresa) = 1 Then

                                ' Existing meters are looked up by company and subscriber only,
                                ' whatever their type or serial.
                                Dim selectContador As String = "Select * from Contadores where empresa=" & CodigoEmpresa & " and Abonado=" & CodAbonado & ""
                                Dim sco As SqlCommand = New SqlCommand(selectContador, db)
                                Dim daco As SqlDataAdapter = New SqlDataAdapter(sco)
                                Dim cmbco As SqlCommandBuilder = New SqlCommandBuilder(daco)
                                Dim dtCo As New DataTable
                                ' dtCo stays empty when the subscriber has no meter. The command
                                ' builder then supplies the INSERT used by Update below.
                                daco.Fill(dtCo)
                                Dim Fv1 As Date
                                Dim aparato As String = ""

                                ' The meter with the latest feclecact is the one registered.
                                ' On a tie, the one that comes first in the file is kept.
                                Fv1 = medidor(0)("feclecact")
                                ' The first meter is the starting candidate, so a single-meter
                                ' invoice registers its own serial.
                                aparato = medidor(0)("numseriemedidor")
                                For Each row1 As DataRow In medidor
                                    ' feclecact is XML text compared with the Date Fv1. The
                                    ' late-bound comparison converts the text to a Date.
                                    If row1.Item("feclecact") > Fv1 Then
                                        aparato = row1.Item("numseriemedidor")
                                        Fv1 = row1.Item("feclecact")
                                    End If
                                Next

                                If dtCo.Rows.Count = 0 Then
                                    Dim drNew As DataRow = dtCo.NewRow()
                                    drNew("Empresa") = CodigoEmpresa
                                    drNew("Abonado") = CodAbonado
                                    ' TipoAparato 1 and ClaseAparato 1 are the values the serial
                                    ' check later searches Contadores with. A meter created here
                                    ' is therefore the one compared there.
                                    drNew("TipoAparato") = 1
                                    drNew("ClaseAparato") = 1
                                    ' Numero keeps the last 15 characters, so an 18-character
                                    ' serial loses its first 3.
                                    If aparato.Length > 15 Then
                                        drNew("Numero") = aparato.Substring(aparato.Length - 15, 15)
                                    Else
                                        drNew("Numero") = aparato
                                    End If

                                    dtCo.Rows.Add(drNew)

                                    ' Update sends only the new row. Rows already in dtCo are
                                    ' never changed.
                                    daco.Update(dtCo)
                                End If

                            End If

                            ' ajuste2 keeps the total adjustment for ExtraTotalActiva and
                            ' incident 14.
                            Dim ajuste2 As Double = 0
                            ' ajuste itself is not changed after this point. ajuste2 is the copy
                            ' stored in ExtraTotalActiva and tested for incident 14.
                            ajuste2 = ajuste

                            ' An over-long reading only shows a warning. Nothing is written
                            ' for this invoice, it is not marked Procesado and its file is not
                            ' saved, so it stays Abierto for the next run.
                            If demasiadoLargo(lectura_activa_act.ToString) Then
                                ' Chr(13) puts the file name and the rejected reading on separate
                                ' lines of the warning.
                                MessageBox.Show("No se puede grabar la siguiente información" & Chr(13) & "Factura:" & Chr(13) & row("Nombre Fichero") & Chr(13) & "Activa: " & lectura_activa_act, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ElseIf demasiadoLargo(lectura_activa_ant.ToString) Then
                                MessageBox.Show("No se puede grabar la siguiente información" & Chr(13) & "Factura:" & Chr(13) & row("Nombre Fichero") & Chr(13) & "Activa: " & lectura_activa_ant, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            Else

                                Dim cmdbp As SqlCommandBuilder

                                ' The receipt is keyed by company, supplier, trimmed series
                                ' and invoice number.
                                Dim selpp As String = "Select * from ReciboGraficoCompras where empresa=" & CodigoEmpresa & " and Proveedor=" & CentroDistribuidora & " and Serie=@serie and Numero=@numero"
                                Dim scopp As New SqlCommand(selpp, db)
                                scopp.Parameters.Add("@serie", SqlDbType.NVarChar).Value = Trim(Factura)
                                ' numfactura is still the grid's number here, with any '-' and '.'
                                ' characters.
                                scopp.Parameters.Add("@numero", SqlDbType.NVarChar).Value = numfactura
                                Dim dacopp As New SqlDataAdapter(scopp)
                                cmdbp = New SqlCommandBuilder(dacopp)
                                Dim dtCopp As New DataTable
                                ' CommandTimeout 0 lets the query run with no time limit.
                                scopp.CommandTimeout = 0
                                ' dtCopp is either empty, in which case the new receipt is added
                                ' to it, or it holds the existing receipt, which is left
                                ' unchanged.
                                dacopp.Fill(dtCopp)

                                ' An existing receipt is only reported. The toll invoice,
                                ' readings, incidents, control row and the Procesado mark
                                ' below still run.
                                If dtCopp.Rows.Count <> 0 Then
                                    ' The warning names the invoice number and the subscriber, so
                                    ' the user can find the existing receipt.
                                    MessageBox.Show("Ya existe la Factura de Peaje. " & numfactura & " del cliente " & CodAbonado & ".", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                End If

                                ' This runs only when no receipt exists yet. A type "A"
                                ' invoice with a negative total and a positive base is turned
                                ' positive here, so the sign rule then stores it negative. For
                                ' example, a total of −121 with a base of 100 ends up as Total
                                ' −121 and BaseImponible −100. When a receipt already exists,
                                ' the total keeps its XML sign for the rows written further
                                ' down.
                                If dtCopp.Rows.Count = 0 Then
                                    ' The change of sign is made on ImporteTotal itself, so every
                                    ' sign-rule test after this line, including the toll invoice
                                    ' and control row, sees the changed value.
                                    If tipoFactura = "A" And ImporteTotal < 0 And BaseImponible > 0 Then ImporteTotal = ImporteTotal * -1
                                End If

                                If dtCopp.Rows.Count = 0 Then

                                    Dim rowp As DataRow = dtCopp.NewRow

                                    ' TipoFactura takes the XML tipofactura field, while ClaseFact
                                    ' takes clasefact. The two columns hold different fields.
                                    rowp("TipoFactura") = clase_fact
                                    ' Remesa receives "0" when the XML had no usable idremesa.
                                    rowp("Remesa") = id_remesa
                                    rowp("Empresa") = CodigoEmpresa
                                    rowp("Proveedor") = CentroDistribuidora
                                    rowp("ClaseFact") = clase_factura
                                    ' FactorConversion, ConsumokWh and CaudalConsumido always
                                    ' come from the first meter. CInt rounds qdaplicado, so
                                    ' 12,6 becomes 13. A blank or non-numeric value stores 0.
                                    rowp("FactorConversion") = medidor(0).Item("factorconver").ToString.Replace(".", ",")
                                    rowp("ConsumokWh") = medidor(0).Item("consumokwh").ToString.Replace(".", ",")
                                    Try
                                        rowp("CaudalConsumido") = CInt(medidor(0).Item("qdaplicado").ToString.Replace(".", ","))
                                    Catch
                                        rowp("CaudalConsumido") = 0
                                    End Try


                                    ' With a pseudo-invoice, the full series is stored and
                                    ' ConPseudo is "S". Otherwise only the first four
                                    ' characters are stored, trimmed.
                                    If pseudoFactura <> "" Then
                                        ' With a pseudo-invoice the series can be longer than four
                                        ' characters, since it is stored whole.
                                        rowp("Serie") = Factura
                                        rowp("ConPseudo") = "S"
                                    Else
                                        rowp("ConPseudo") = "N"
                                        If Factura.Length > 4 Then
                                            ' Example: series "ABCDEF" with no pseudo-invoice is
                                            ' stored as "ABCD". A series of four characters or
                                            ' fewer, such as "E", is stored unchanged.
                                            rowp("Serie") = Trim(Factura.Substring(0, 4))
                                        Else
                                            rowp("Serie") = Factura
                                        End If
                                    End If

                                    ' Numero keeps the invoice number from the grid, including any
                                    ' '-' and '.'.
                                    rowp("Numero") = numfactura
                                    rowp("Cliente") = CodAbonado
                                    ' AñoLectura and BimLectura take the year and month of the
                                    ' import date, not the reading period.
                                    rowp("AñoLectura") = Date.Now.Year
                                    ' BimLectura here is a calendar month, 1 to 12, whatever the
                                    ' subscriber's billing period.
                                    rowp("BimLectura") = Date.Now.Month
                                    rowp("CodAbonado") = CodAbonado
                                    ' These subscriber fields come from the first row of dtT1,
                                    ' which is either the lowest active CodAbonado or the most
                                    ' recently dropped subscriber.
                                    rowp("NombreAbonado") = dtT1(0)("NombreAbonado")
                                    rowp("nombreCalle") = dtT1(0)("NombreCalle")
                                    rowp("NumDomicilio") = dtT1(0)("NumDomicilio")
                                    rowp("Ciudad") = dtT1(0)("Ciudad")
                                    ' A NULL texto-ciudad from the join is DBNull, which is not
                                    ' Nothing, so it is copied across as DBNull.
                                    If dtT1(0)("texto-ciudad") IsNot Nothing Then
                                        rowp("texto-ciudad") = dtT1(0)("TEXTO-CIUDAD")
                                    End If

                                    rowp("CodPostal1") = dtT1(0)("DistriPostal")
                                    Dim selfiscales1 As String = "Select RazonFiscal,DireccionFiscal,NumeroFiscal,PoblacionFiscal,EntidadBancariaFactu" + _
                                        ",NumCuenta,ExtensionFiscal,FormaPagoFactu,CodigoPostalFiscal from Comercializadoras where empresa=" & CodigoEmpresa & " and Codigo=" & emp_destino & ""
                                    Dim scofiscales As SqlCommand = New SqlCommand(selfiscales1, db)
                                    Dim dacofiscales As SqlDataAdapter = New SqlDataAdapter(scofiscales)
                                    Dim comcofiscales As SqlCommandBuilder = New SqlCommandBuilder(dacofiscales)
                                    Dim dtfiscales As New DataTable
                                    dacofiscales.Fill(dtfiscales)

                                    ' Fiscal and bank data come from the destination company
                                    ' in Comercializadoras. When it has no row, these columns
                                    ' stay unset.
                                    If dtfiscales.Rows.Count <> 0 Then
                                        If dtfiscales(0)("RazonFiscal") IsNot Nothing Then
                                            ' The fiscal name and town are cut to 40 characters,
                                            ' and NomCentro below to 20.
                                            rowp("Nombre2Abonado") = Mid(dtfiscales(0)("RazonFiscal").ToString, 1, 40)
                                        End If
                                        ' These direct copies carry DBNull over unchanged when the
                                        ' Comercializadoras column is NULL.
                                        rowp("Domicilio2") = dtfiscales(0)("DireccionFiscal")
                                        rowp("Num2Domicilio") = dtfiscales(0)("NumeroFiscal")
                                        If dtfiscales(0)("PoblacionFiscal") IsNot Nothing Then
                                            rowp("texto-ciudad1") = Mid(dtfiscales(0)("PoblacionFiscal").ToString, 1, 40)
                                        End If
                                        rowp("extnumerodomici2") = dtfiscales(0)("ExtensionFiscal")

                                        If dtfiscales(0)("EntidadBancariaFactu") IsNot Nothing Then

                                            ' CodBanco keeps the bank code itself, and Ban2-nom
                                            ' below receives its name.
                                            rowp("CodBanco") = dtfiscales(0)("EntidadBancariaFactu")

                                            Dim cmdbfiscales As SqlCommand
                                            Dim dtfiscalesbanco As New DataTable
                                            Dim dacofiscalesbanco As SqlDataAdapter
                                            Dim comcofiscalesbanco As SqlCommandBuilder
                                            ' The bank name comes from TablaBan2 for the current
                                            ' company.
                                            Dim selfiscalesbanco As String = "Select [ban2-nom] from TablaBan2 where [ban2-emp]=" & CodigoEmpresa & " and [ban2-cod]=@codBanco"

                                            cmdbfiscales = New SqlCommand(selfiscalesbanco, db)
                                            ' The bank code is sent as text, whatever its type in
                                            ' Comercializadoras.
                                            cmdbfiscales.Parameters.Add("@codBanco", SqlDbType.NVarChar).Value = dtfiscales(0)("EntidadBancariaFactu").ToString
                                            dacofiscalesbanco = New SqlDataAdapter(cmdbfiscales)
                                            comcofiscalesbanco = New SqlCommandBuilder(dacofiscalesbanco)

                                            dacofiscalesbanco.Fill(dtfiscalesbanco)
                                            If dtfiscalesbanco.Rows.Count <> 0 Then
                                                If dtfiscalesbanco(0)("Ban2-nom") IsNot Nothing Then
                                                    ' Ban2-nom is written only when TablaBan2 has a row
                                                    ' for the code. Otherwise the column stays unset.
                                                    rowp("Ban2-nom") = dtfiscalesbanco(0)("Ban2-nom")
                                                End If
                                            End If
                                            dtfiscalesbanco.Dispose()

                                        End If

                                        ' Characters 5 to 8 of the account go to CSucursal,
                                        ' and characters 9 and 10 to DC. For example,
                                        ' "12345678901234567890" gives "5678" and "90".
                                        If dtfiscales(0)("NumCuenta") IsNot Nothing Then
                                            If dtfiscales(0)("NumCuenta") <> "" Then
                                                ' The whole account number is also stored as it is,
                                                ' next to the branch and check-digit parts.
                                                rowp("NumCuenta") = dtfiscales(0)("NumCuenta")
                                                rowp("CSucursal") = Mid(dtfiscales(0)("NumCuenta"), 5, 4)
                                                rowp("DC") = Mid(dtfiscales(0)("NumCuenta"), 9, 2)

                                            End If
                                        End If

                                        ' ENERGIA-CAL on the receipt receives the payment method,
                                        ' FormaPagoFactu.
                                        rowp("ENERGIA-CAL") = dtfiscales(0)("FormaPagoFactu")
                                        rowp("CodPostal2") = dtfiscales(0)("CodigoPostalfiscal")
                                    End If

                                    dtfiscales.Dispose()

                                    ' NIF is the document number from the XML invoice, not from
                                    ' the subscriber.
                                    rowp("NIF") = nif
                                    rowp("CNAE") = dtT1(0)("Cnae")
                                    rowp("Poliza") = dtT1(0)("Poliza")
                                    ' The receipt's period fields for peak, off-peak, flat,
                                    ' reactive and maximeter are all set to 0.
                                    rowp("Punta") = 0
                                    rowp("Valle") = 0
                                    rowp("Llana") = 0
                                    rowp("Reactiva") = 0
                                    rowp("maximetro") = 0
                                    rowp("maximetro2") = 0

                                    ' Transformation centre and circuit come from the subscriber.
                                    ' The centre's name is looked up below.
                                    rowp("Centrotransformacion") = dtT1(0)("CentroTransformacion")
                                    rowp("circuito") = dtT1(0)("Circuito")

                                    If dtT1(0)("CentroTransformacion") IsNot Nothing Then

                                        ' The company code is placed in quotes in the SQL text,
                                        ' while the centre code goes through @codCentro.
                                        Dim selecentros1 As String = "Select NomCentro from Centros where empresa= '" & CodigoEmpresa & "' and Codcentro= @codCentro"
                                        Dim scocentros As SqlCommand = New SqlCommand(selecentros1, db)
                                        scocentros.Parameters.Add("@codCentro", SqlDbType.NVarChar).Value = dtT1(0)("CentroTransformacion").ToString
                                        Dim dacocentros As SqlDataAdapter = New SqlDataAdapter(scocentros)
                                        Dim cmbcocentros As SqlCommandBuilder = New SqlCommandBuilder(dacocentros)
                                        Dim dtcentros As New DataTable
                                        dacocentros.Fill(dtcentros)

                                        If dtcentros.Rows.Count <> 0 Then
                                            If dtcentros(0)("NomCentro") IsNot Nothing Then
                                                ' NomCentro is written only when Centros has a row
                                                ' for this centre.
                                                rowp("NomCentro") = Mid(dtcentros(0)("NomCentro").ToString, 1, 20)

                                            End If
                                        End If
                                        dtcentros.Dispose()

                                    End If

                                    ' DiasFacturar, DiasFacturar1 and DiasFacturar2 all receive
                                    ' MesesPeriodo's result. That is the meses of the company's
                                    ' Periodos row for the billing period, or 2 when there is
                                    ' none.
                                    rowp("DiasFacturar") = MesesPeriodo(dtT1(0)("PeriodoFacturacion"))
                                    rowp("PuntaAnterior") = 0
                                    rowp("LlanaAnterior") = 0
                                    rowp("ValleAnterior") = 0
                                    rowp("PtsPotencia") = 0
                                    rowp("Ptskwh") = 0
                                    ' nombretarifa always receives the XML tipopeaje, while Tarifa
                                    ' is set only when that text is not empty.
                                    rowp("nombretarifa") = tarifa
                                    rowp("Modo") = dtT1(0)("Modo")
                                    If tarifa <> "" Then
                                        rowp("Tarifa") = tarifa
                                    End If

                                    rowp("extnumerodomici1") = dtT1(0)("Extnumerodomici1")

                                    ' NumFactura keeps the last nine characters once '-' and
                                    ' '.' are removed, and only if they parse as an Integer;
                                    ' otherwise the column is left unset. For example,
                                    ' "AB-12.345678901" becomes "AB12345678901", which gives
                                    ' "345678901".
                                    Dim digitos As String = Replace(numfactura, "-", "")
                                    digitos = Replace(digitos, ".", "")
                                    If digitos.Length > 9 Then
                                        ' Nine digits always fit an Integer, so the parse can only
                                        ' fail because of characters other than digits.
                                        Dim cadenaSub As String = digitos.Substring(digitos.Length - 9, 9)
                                        Dim resultado As Integer = 0
                                        If Integer.TryParse(cadenaSub, resultado) Then
                                            rowp("NumFactura") = digitos.Substring(digitos.Length - 9, 9)
                                        End If

                                    Else
                                        ' Example: "12345" is stored as it is, while "12345X"
                                        ' fails to parse and NumFactura stays unset.
                                        Dim cadenaSub As String = digitos
                                        Dim resultado As Integer = 0
                                        If Integer.TryParse(cadenaSub, resultado) Then
                                            rowp("NumFactura") = digitos
                                        End If
                                    End If

                                    rowp("ConsumoPunta") = 0
                                    rowp("ConsumoValle") = 0
                                    rowp("ConsumoLlana") = 0
                                    rowp("ConsumoReactiva") = 0
                                    ' The meter counters NCC_ACTI and N_CC_REAC are copied from
                                    ' the subscriber.
                                    rowp("NCC_ACTI") = dtT1(0)("NCC_ACTI")
                                    rowp("N_CC_REAC") = dtT1(0)("N_CC_REAC")

                                    ' The sign rule: for a type "A" invoice with a
                                    ' non-negative total, every amount is stored negated, and
                                    ' all other invoices keep the signs from the XML. The same
                                    ' test guards each amount written to the receipt, the toll
                                    ' invoice and the control row, so any new amount column
                                    ' needs the same treatment.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("talqreac") = -alqReac Else rowp("talqreac") = alqReac


                                    ' The sign rule is applied to each amount column separately.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("ImporteCesionContador") = -ImporteCesionContador Else rowp("ImporteCesionContador") = ImporteCesionContador
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("ImporteCanon") = -importe_canon Else rowp("ImporteCanon") = importe_canon

                                    ' When there is a canon amount, its daily rate is matched
                                    ' to a CanonFinca code, creating one if needed, and
                                    ' assigned to the subscriber. Without one, the
                                    ' subscriber's canon is set to NULL.
                                    If importe_canon <> 0 Then

                                        ' TextoCanon is written only when there is a canon amount.
                                        rowp("TextoCanon") = "Canon IRC"
                                        Dim ImporteCanonIRC As Double
                                        Dim modofacturacion As String
                                        ' dias is the DateDiff in days between the canon
                                        ' dates. Companies with ModoFact "B" and FacturarDias
                                        ' 1 count one more day. For example, 30,00 over 30
                                        ' days gives 1,000000, and over 31 days gives
                                        ' 0,967742.
                                        Dim dias As Long = DateDiff(DateInterval.Day, fechaDesdeCanon, fechaHastaCanon)
                                        ' Companies whose ModoFact is anything other than "B",
                                        ' including NULL turned into '', keep mode "A" and never
                                        ' add the extra day.
                                        modofacturacion = "A"

                                        Dim Select1 As String = "Select isnull(ModoFact,'') as ModoFact,isnull(FacturarDias,0) as FacturarDias from Empresa where codigoempresa= @Empresa"

                                        Dim cmdae1 As New SqlCommand(Select1, db)
                                        cmdae1.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                        Dim adpae1 As New SqlDataAdapter(cmdae1)
                                        Dim cmbaab As New SqlCommandBuilder(adpae1)
                                        Dim dtae1 As New DataTable
                                        ' dtae1 is read for ModoFact and FacturarDias only.
                                        adpae1.Fill(dtae1)
                                        ' Empresa must have a row for CodigoEmpresa, otherwise
                                        ' Rows(0) throws.
                                        If Trim(dtae1.Rows(0)("ModoFact")) = "B" Then modofacturacion = "B"
                                        ' Example: canon dates 30 days apart give dias 30. A
                                        ' company with ModoFact "B" and FacturarDias 1 counts 31.
                                        If modofacturacion = "B" And dtae1.Rows(0)("FacturarDias") = 1 Then dias = dias + 1
                                        ' Canon dates on the same day give 0 days. That becomes 1,
                                        ' so the division below never divides by zero.
                                        If dias = 0 Then dias = 1
                                        ' Math.Round with 6 decimals and no mode argument rounds a
                                        ' midpoint to the nearest even digit.
                                        ImporteCanonIRC = Math.Round(importe_canon / dias, 6)

                                        ' CanonFinca is matched by exact equality on the
                                        ' rounded daily amount. Changing the rounding to
                                        ' anything other than 6 decimals would stop existing
                                        ' codes from being found.
                                        Dim selacanon As New SqlCommand("Select Codigo from CanonFinca where Empresa= @Empresa and Importe=@Importe", db)
                                        selacanon.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                        ' The rounded daily rate is sent as a Float, which maps to
                                        ' the Double value as it is.
                                        selacanon.Parameters.Add("@Importe", SqlDbType.Float).Value = ImporteCanonIRC
                                        Dim daac As New SqlDataAdapter(selacanon)
                                        Dim cmbac As New SqlCommandBuilder(daac)
                                        Dim dtCanon As New DataTable
                                        daac.Fill(dtCanon)
                                        Dim cmdacanon As SqlCommand

                                        If dtCanon.Rows.Count <> 0 Then
                                            cmdacanon = New SqlCommand("update abonados set canon=@Canon where empresa=@Empresa and codabonado=@Abonado", db)
                                            cmdacanon.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            cmdacanon.Parameters.Add("@Abonado", SqlDbType.Int).Value = dtT1(0)("CodAbonado")
                                            ' Only the first CanonFinca code with this exact daily
                                            ' amount is assigned.
                                            cmdacanon.Parameters.Add("@Canon", SqlDbType.Int).Value = dtCanon.Rows(0)("Codigo")
                                            cmdacanon.ExecuteNonQuery()
                                        Else
                                            ' A new code is max(Codigo) + 1, described as a
                                            ' common-installation rental with period "D".
                                            selacanon = New SqlCommand("Select max(Codigo) as Codigo from CanonFinca where Empresa= @Empresa ", db)
                                            selacanon.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            Dim maximo As Object = selacanon.ExecuteScalar()
                                            Dim maxcanon As Long = If(IsDBNull(maximo), 0, maximo)
                                            ' Example: when the company has no CanonFinca rows
                                            ' yet, MAX returns NULL, maxcanon starts at 0 and the
                                            ' new code is 1.
                                            maxcanon = maxcanon + 1

                                            ' The new code is inserted and assigned in two
                                            ' separate commands.
                                            selacanon = New SqlCommand("insert into Canonfinca(Empresa,codigo,Descripcion,Importe,Periodo) values(@Empresa,@Canon,@Descripcion,@Importe,@Periodo)", db)
                                            selacanon.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            selacanon.Parameters.Add("@Canon", SqlDbType.Int).Value = maxcanon
                                            selacanon.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Alquiler instalacion común"
                                            selacanon.Parameters.Add("@Importe", SqlDbType.Float).Value = ImporteCanonIRC
                                            ' The new code's period is "D", matching the daily
                                            ' amount computed above.
                                            selacanon.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = "D"
                                            selacanon.ExecuteNonQuery()

                                            cmdacanon = New SqlCommand("update abonados set canon=@Canon where empresa=@Empresa and codabonado=@Abonado", db)
                                            cmdacanon.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            cmdacanon.Parameters.Add("@Abonado", SqlDbType.Int).Value = dtT1(0)("CodAbonado")
                                            cmdacanon.Parameters.Add("@Canon", SqlDbType.Int).Value = maxcanon
                                            cmdacanon.ExecuteNonQuery()
                                        End If

                                    Else
                                        Dim cmdbabo3 As SqlCommand = New SqlCommand("update abonados set canon=null where empresa=@Empresa and codabonado=@Abonado", db)
                                        cmdbabo3.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                        cmdbabo3.Parameters.Add("@Abonado", SqlDbType.Int).Value = dtT1(0)("CodAbonado")
                                        ' A subscriber whose invoice has no canon amount loses any
                                        ' canon code it had.
                                        cmdbabo3.ExecuteNonQuery()
                                    End If
                                    rowp("alqreac") = 0
                                    rowp("ACTIVA") = 0
                                    ' ConsumoTotalActiva1 stores consumo_activa without the sign
                                    ' rule. ConsumoTotalActiva2 is always 0.
                                    rowp("ConsumoTotalActiva1") = consumo_activa
                                    rowp("ConsumoTotalActiva2") = 0

                                    ' Iva and Iva1 receive the same rate, and Iva2 stays 0.
                                    rowp("Iva") = IVA1
                                    rowp("Iva1") = IVA
                                    rowp("Iva2") = IVA2
                                    rowp("Impuesto") = 0
                                    rowp("coeficiente") = 0
                                    rowp("ImporteDiscriminador") = 0
                                    rowp("ImporteReactiva") = 0
                                    ' FechaBoeFra takes the first BOE date as a Date, and boe
                                    ' below stores the same date as dd/MM/yyyy text.
                                    rowp("FechaBoeFra") = fechaBoe
                                    rowp("ImporteConsumo") = 0
                                    rowp("PCKWNOC") = 0
                                    rowp("ImportePotencia") = 0
                                    ' These two also hold MesesPeriodo's month count, one query
                                    ' per column.
                                    rowp("DiasFacturar1") = MesesPeriodo(dtT1(0)("PeriodoFacturacion"))
                                    rowp("DiasFacturar2") = MesesPeriodo(dtT1(0)("PeriodoFacturacion"))
                                    ' The sign-rule test reads ImporteTotal after any change of
                                    ' sign for a type "A" invoice.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("BaseImponible") = -BaseImponible Else rowp("BaseImponible") = BaseImponible

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("Base1") = -Base1 Else rowp("Base1") = Base1

                                    ' Base2 holds whatever the total has beyond base plus tax,
                                    ' negated with the others.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("Base2") = -Base2 Else rowp("Base2") = Base2
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("ImporteIva") = -CuotaIva Else rowp("ImporteIva") = CuotaIva

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("Cuota1") = -Cuota1 Else rowp("Cuota1") = Cuota1

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("Cuota2") = -Cuota2 Else rowp("Cuota2") = Cuota2

                                    ' Once Base1 has been negated by the sign rule, Importe is
                                    ' forced negative too, whatever sign importetotal has in
                                    ' the XML. All other invoices store importetotal as it
                                    ' comes.
                                    If tipoFactura = "A" And ImporteTotal >= 0 And rowp("Base1") < 0 Then
                                        rowp("Importe") = dsObj_Factura("importetotal").ToString.Replace(".", ",")
                                        ' Example: a type "A" invoice with importetotal "50.00"
                                        ' and a positive base stores Importe −50, because Base1
                                        ' has just been stored negative.
                                        If rowp("Importe") > 0 Then rowp("Importe") = (dsObj_Factura("importetotal").ToString.Replace(".", ",")) * -1
                                    Else
                                        ' All other invoices store the XML total converted as it
                                        ' is, without the changes made to ImporteTotal.
                                        rowp("Importe") = dsObj_Factura("importetotal").ToString.Replace(".", ",")
                                    End If

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("ImportePotencia") = -ImportePotencia Else rowp("ImportePotencia") = ImportePotencia

                                    ' ImporteConsumo on the receipt is the summed 0017 energy
                                    ' amount.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("ImporteConsumo") = -ImporteEner Else rowp("ImporteConsumo") = ImporteEner

                                    ' Both Fecha and FechaRegistro take the invoice date from the
                                    ' XML.
                                    rowp("Fecha") = fechaFactura
                                    rowp("FechaRegistro") = fechaFactura
                                    rowp("boe") = Format(fechaBoe, "dd/MM/yyyy")

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowp("alquilermes") = -alqReac Else rowp("alquilermes") = alqReac

                                    rowp("costeservicio") = 0
                                    rowp("cteactiva") = dtT1(0)("Cteacti")
                                    rowp("MAXISN") = dtT1(0)("MAXISN")
                                    rowp("CTE-MAXI") = dtT1(0)("CTE_MAXI")
                                    rowp("TipoPeriodo") = dtT1(0)("PeriodoFacturacion")
                                    ' These take the reading window as it stands here. A one-day
                                    ' move against the last stored reading happens later and does
                                    ' not reach the receipt.
                                    rowp("FechaLectura") = fechaHastaMcp
                                    rowp("FechaLecturaAnt") = fechaDesdeMcp

                                    ' AM is "A" for normal ("N") invoices and "M" for every
                                    ' other type.
                                    rowp("AM") = "A"
                                    ' Invoice types "A", "B", "R" and an empty clasefact all give
                                    ' "M".
                                    If tipoFactura <> "N" Then rowp("AM") = "M"

                                    rowp("TipoCliente") = "P"
                                    rowp("CUPS") = dtT1(0)("Cups")
                                    rowp("AmpExtension1") = dtT1(0)("AmpExtension1")
                                    ' TraspasoProveedores starts as "N" for every new receipt.
                                    rowp("TraspasoProveedores") = "N"
                                    dtCopp.Rows.Add(rowp)
                                    ' The command builder generates the INSERT from the receipt
                                    ' query. Only this new row is sent.
                                    dacopp.Update(dtCopp)
                                End If

                                dtCopp.Dispose()

                                ' FacturaPeajeCompras uses the same key as the receipt and is
                                ' inserted only when no row exists.
                                Dim selectpp As String = "Select * from FacturaPeajeCompras where empresa=" & CodigoEmpresa & " and Proveedor=" & CentroDistribuidora & " and Serie=@serie and Numero=@numero"
                                ' The toll invoice is looked up with the same series and number
                                ' values as the receipt, separately from it.
                                Dim scoppEmp As SqlCommand = New SqlCommand(selectpp, db)
                                scoppEmp.Parameters.Add("@serie", SqlDbType.NVarChar).Value = Trim(Factura)
                                scoppEmp.Parameters.Add("@numero", SqlDbType.NVarChar).Value = numfactura
                                Dim dacoppEmp As SqlDataAdapter = New SqlDataAdapter(scoppEmp)
                                Dim cmbcoppEmp As SqlCommandBuilder = New SqlCommandBuilder(dacoppEmp)
                                Dim dtcoppEmp As New DataTable
                                dacoppEmp.Fill(dtcoppEmp)

                                If dtcoppEmp.Rows.Count = 0 Then
                                    ' The toll invoice is written whether or not a receipt already
                                    ' existed.
                                    Dim rowEmp As DataRow = dtcoppEmp.NewRow()
                                    rowEmp("Empresa") = CodigoEmpresa
                                    rowEmp("Proveedor") = CentroDistribuidora
                                    If pseudoFactura <> "" Then
                                        ' The series rule is the same as on the receipt: whole
                                        ' with a pseudo-invoice, first four characters otherwise.
                                        rowEmp("Serie") = Factura
                                    Else
                                        If Factura.Length > 4 Then
                                            rowEmp("Serie") = Trim(Factura.Substring(0, 4))
                                        Else
                                            rowEmp("Serie") = Factura
                                        End If
                                    End If

                                    rowEmp("Numero") = numfactura
                                    rowEmp("Cliente") = dtT1(0)("CodAbonado")
                                    ' Año and Mes are the calendar year and month of the import,
                                    ' like AñoLectura and BimLectura on the receipt.
                                    rowEmp("Año") = Date.Now.Year
                                    rowEmp("Mes") = Date.Now.Month
                                    rowEmp("CodAbonado") = dtT1(0)("CodAbonado")
                                    ' numfactura itself loses its '-' and '.' here. When this
                                    ' insert runs, ControlClientesDFacturas below is therefore
                                    ' searched and filled with the stripped number.
                                    numfactura = Replace(numfactura, "-", "")
                                    numfactura = Replace(numfactura, ".", "")
                                    If numfactura.Length > 9 Then
                                        ' Example: "AB-12.345678901" becomes "AB12345678901",
                                        ' whose last nine characters "345678901" are stored.
                                        Dim cadenaSub As String = numfactura.Substring(numfactura.Length - 9, 9)
                                        Dim resultado As Integer = 0
                                        If Integer.TryParse(cadenaSub, resultado) Then
                                            rowEmp("NumFactura") = numfactura.Substring(numfactura.Length - 9, 9)
                                        End If

                                    Else
                                        Dim cadenaSub As String = numfactura

                                        Dim resultado As Integer = 0
                                        If Integer.TryParse(cadenaSub, resultado) Then
                                            rowEmp("NumFactura") = numfactura
                                        End If

                                    End If

                                    ' The readings are stored without the sign rule, while the
                                    ' consumptions below follow it.
                                    rowEmp("LecturaP1Ant") = lectura_activa_ant
                                    rowEmp("LecturaP1Act") = lectura_activa_act

                                    ' ConsumoP1 and TotConsumoP1 store the same consumption
                                    ' and follow the sign rule.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowEmp("ConsumoP1") = -consumo_activa Else rowEmp("ConsumoP1") = consumo_activa

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowEmp("TotConsumoP1") = -consumo_activa Else rowEmp("TotConsumoP1") = consumo_activa

                                    ' Power is stored in period P1 only, and P2 to P6 are set to
                                    ' 0.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then rowEmp("ImportePotP1") = -ImportePotencia Else rowEmp("ImportePotP1") = ImportePotencia

                                    rowEmp("ImportePotP2") = 0
                                    rowEmp("ImportePotP3") = 0
                                    rowEmp("ImportePotP4") = 0
                                    rowEmp("ImportePotP5") = 0
                                    rowEmp("ImportePotP6") = 0

                                    ' The text for PrecioEnerP1 is written only when its price is
                                    ' non-zero.
                                    rowEmp("PrecioEnerP1") = PrecioEnerP1
                                    If rowEmp("PrecioEnerP1") <> 0 Then
                                        rowEmp("TextoEnerP1") = rowEmp("PrecioEnerP1") & " x " & TextoEnerP1
                                    End If


                                    If tipoFactura = "A" And ImporteTotal >= 0 Then
                                        ' Energy is stored in period P1 only, and P2 to P6 are set
                                        ' to 0.
                                        rowEmp("ImporteEnerP1") = -ImporteEner
                                    Else
                                        rowEmp("ImporteEnerP1") = ImporteEner
                                    End If

                                    rowEmp("ImporteEnerP2") = 0
                                    rowEmp("ImporteEnerP3") = 0
                                    rowEmp("ImporteEnerP4") = 0
                                    rowEmp("ImporteEnerP5") = 0
                                    rowEmp("ImporteEnerP6") = 0


                                    ' The six period labels are plain texts "P1" to "P6".
                                    rowEmp("TextP1") = "P1"
                                    rowEmp("TextP2") = "P2"
                                    rowEmp("TextP3") = "P3"
                                    rowEmp("TextP4") = "P4"
                                    rowEmp("TextP5") = "P5"
                                    rowEmp("TextP6") = "P6"

                                    ' The maximeter, reactive and loss columns of all six periods
                                    ' are set to 0 so none of them is stored as NULL.
                                    For rowIndex As Integer = 1 To 6
                                        rowEmp("PrecioMaxP" & rowIndex & "") = 0
                                        rowEmp("ImporteMaxP" & rowIndex & "") = 0
                                        rowEmp("RecP" & rowIndex & "") = 0
                                        rowEmp("CantRecP" & rowIndex & "") = 0
                                        rowEmp("PerdidasP" & rowIndex & "") = 0
                                    Next


                                    If tipoFactura = "A" And ImporteTotal >= 0 Then
                                        ' The rental amount follows the same sign rule as the
                                        ' receipt's talqreac.
                                        rowEmp("ImporteAlquiler") = -ImporteAlquiler
                                    Else
                                        rowEmp("ImporteAlquiler") = ImporteAlquiler
                                    End If

                                    rowEmp("TipoPeriodo") = dtT1(0)("PeriodoFacturacion")
                                    ' AM follows the same rule as on the receipt.
                                    rowEmp("AM") = "A"
                                    If tipoFactura <> "N" Then rowEmp("AM") = "M"

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then
                                        rowEmp("BaseImponible") = -BaseImponible
                                    Else
                                        rowEmp("BaseImponible") = BaseImponible
                                    End If

                                    ' IVA stores the rate with no sign, while the base and tax
                                    ' amounts follow the sign rule.
                                    rowEmp("IVA") = IVA1

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then
                                        rowEmp("CuotaIVA") = -CuotaIva
                                    Else
                                        rowEmp("CuotaIVA") = CuotaIva
                                    End If

                                    If tipoFactura = "A" And ImporteTotal >= 0 Then
                                        ' Total reads ImporteTotal after any change of sign made
                                        ' before the receipt.
                                        rowEmp("Total") = -ImporteTotal
                                    Else
                                        rowEmp("Total") = ImporteTotal
                                    End If

                                    ' EmpCualificadoPeaje is the issuer code from the XML header.
                                    rowEmp("EmpCualificadoPeaje") = emp_emisora
                                    rowEmp("CliCualificadoPeaje") = dtT1(0)("CodAbonado")
                                    ' CP is always "P".
                                    rowEmp("CP") = "P"
                                    ' ExtraTotalActiva stores the total meter adjustment
                                    ' collected over all meters.
                                    rowEmp("ExtraTotalActiva") = ajuste2

                                    dtcoppEmp.Rows.Add(rowEmp)
                                    dacoppEmp.Update(dtcoppEmp)
                                    ' The table is disposed only in this branch. When the toll
                                    ' invoice already existed, dtcoppEmp is not disposed.
                                    dtcoppEmp.Dispose()
                                End If

                                ' continuar only decides whether the reading and the extra
                                ' lines are written. Incidents are stored and the invoice is
                                ' marked Procesado either way. A code 10 kept from before
                                ' stops the reading.
                                Dim continuar As Boolean = True
                                ' A stored code 10 is the only prior state that stops the reading
                                ' before any check runs.
                                If codigoIncidencia = 10 Then
                                    continuar = False
                                End If

                                ' And binds tighter than Or. Readings are skipped for
                                ' inspection invoices, and when the company has
                                ' NoGrabarLectura 1 and the subscriber's SinConsumo is not
                                ' "E". All the work is in the Else.
                                If NoGrabarLectura(CodigoEmpresa) = 1 And dtT1(0)("SinConsumo").ToString <> "E" Or facturaInspeccion Then
                                Else

                                    ' This takes the subscriber's last stored reading, newest
                                    ' year and period first, together with the company's
                                    ' FacturarDias.
                                    Dim selectLectura As String = "select top 1 Lecturas.*,Empresa.FacturarDias from lecturas left join Empresa on Lecturas.empresa=Empresa.codigoempresa where lecturas.Empresa=" & CodigoEmpresa & " and CodAbonado=" & dtT1(0)("CodAbonado") & " order by añolectura desc, bimlectura desc"
                                    ' The subscriber's newest reading is found by year and then
                                    ' period, not by reading date.
                                    Dim scoLectura As SqlCommand = New SqlCommand(selectLectura, db)
                                    Dim dacoLectura As SqlDataAdapter = New SqlDataAdapter(scoLectura)
                                    Dim cmbcoLectura As SqlCommandBuilder = New SqlCommandBuilder(dacoLectura)
                                    Dim dtcoLectura As New DataTable
                                    dacoLectura.Fill(dtcoLectura)
                                    ' An empty result means the subscriber has no reading yet, and
                                    ' the AltasDirectas rule in the Else applies.
                                    If dtcoLectura.Rows.Count <> 0 Then

                                        If medidor.Count >= 1 Then
                                            ' Only the first incident found is kept in
                                            ' codigoIncidencia, but every incident appends its
                                            ' text. textoIncidencias therefore lists them all,
                                            ' while the code names just one.
                                            dv.RowFilter = "Codigo=5"
                                            ' fechaDesdeMcp is already a Date. Date.Parse receives
                                            ' its string form and reads it back with the current
                                            ' culture.
                                            Dim fechalant As Date = Date.Parse(fechaDesdeMcp)
                                            ' A NULL FechaLectura gives an empty string, and
                                            ' Date.Parse then throws, which ends the run.
                                            Dim fechalact1 As Date = Date.Parse(dtcoLectura(0)("FechaLectura").ToString())

                                            ' A gap of more than one day between the last stored
                                            ' reading date and this invoice's start raises
                                            ' incident 5. It stops the reading unless
                                            ' NoCompararFecha is 1.
                                            If Math.Abs(DateDiff(DateInterval.Day, fechalant, fechalact1)) > 1 Then

                                                ' The date check runs first, so code 5 is set here
                                                ' before the reading check.
                                                If codigoIncidencia = 0 Then
                                                    codigoIncidencia = 5
                                                End If
                                                textoIncidencias += dv(0)("Texto") & ". "
                                                ' With NoCompararFecha 1 the incident is still
                                                ' recorded, but the reading continues.
                                                If NoCompararFecha(CodigoEmpresa) <> 1 Then
                                                    continuar = False
                                                End If

                                            ElseIf Math.Abs(DateDiff(DateInterval.Day, fechalant, fechalact1)) = 1 Then

                                                ' A gap of exactly one day moves the start date to
                                                ' the last reading date when FacturarDias is "0".
                                                ' The receipt already holds the XML date, while the
                                                ' reading and the control row get the moved one.
                                                If dtcoLectura(0)("FacturarDias").ToString = "0" Then
                                                    ' Example: a last reading one day before the XML
                                                    ' start moves the start to that last reading date. A
                                                    ' NULL FacturarDias from the left join gives "" and
                                                    ' the date is kept.
                                                    fechaDesdeMcp = fechalact1
                                                End If
                                            End If

                                            ' A previous reading that differs from the stored
                                            ' P1ActivaActual is also incident 5, and a NULL
                                            ' stored value counts as 0. It stops the reading
                                            ' unless NoCompararLectura is 1.
                                            If lectura_activa_ant <> IIf(Not IsDBNull(dtcoLectura(0)("P1ActivaActual")), dtcoLectura(0)("P1ActivaActual"), 0) Then

                                                ' The text is appended only when codigoIncidencia is
                                                ' not already 5, so the date and reading checks do
                                                ' not repeat it.
                                                If codigoIncidencia <> 5 Then

                                                    ' Together with the test above, this records code 5
                                                    ' only when the date check did not already record
                                                    ' it.
                                                    If codigoIncidencia = 0 Then
                                                        codigoIncidencia = 5
                                                    End If

                                                    textoIncidencias += dv(0)("Texto") & ". "
                                                End If

                                                ' With NoCompararLectura 1 the mismatch is recorded
                                                ' but the reading continues.
                                                If NoCompararLectura(CodigoEmpresa) <> 1 Then
                                                    continuar = False
                                                End If
                                            End If
                                        End If

                                        ' haylectura is True here, so the next period is always
                                        ' taken after the stored one.
                                        Dim haylectura As Boolean = True

                                        If haylectura Then

                                            ' The next period follows the last stored one and
                                            ' rolls into the next year after period 6 for
                                            ' two-month billing, or after period 12 for monthly
                                            ' billing. For example, period 6 with Meses 2 gives
                                            ' period 1 of the following year.
                                            anyoLectura = dtcoLectura(0)("AñoLectura")
                                            ' bimLectura is the stored period plus 1, computed
                                            ' late-bound from the column value.
                                            bimLectura = dtcoLectura(0)("BimLectura") + 1

                                            If (dtT1(0)("Meses") = 2 And bimLectura > 6) Or (dtT1(0)("Meses") = 1 And bimLectura > 12) Then
                                                ' Example: monthly billing with stored period 12
                                                ' gives period 1 of the following year.
                                                anyoLectura = anyoLectura + 1
                                                bimLectura = 1
                                            End If
                                        Else
                                            anyoLectura = dtcoLectura(0)("AñoLectura")
                                            bimLectura = dtcoLectura(0)("BimLectura")
                                        End If
                                    Else
                                        ' These zeros remain only when AltasDirectas is not 1. In
                                        ' that case continuar is False, so period 0 never reaches
                                        ' a Lecturas query.
                                        anyoLectura = 0
                                        bimLectura = 0

                                        ' No previous reading. With AltasDirectas, the period
                                        ' is derived from the invoice end date, incident 12 is
                                        ' raised, and the new reading is also passed to
                                        ' GrabarLecturasIniciales. Without it, incident 4
                                        ' stops the reading.
                                        If AltasDirectas(CodigoEmpresa) = 1 Then
                                            ' Incident 12 records that a first reading was created
                                            ' directly.
                                            dv.RowFilter = "Codigo=12"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 12
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                            ' The year of the invoice end date becomes the reading
                                            ' year.
                                            anyoLectura = fechaHastaMcp.Year

                                            If dtT1(0)("Meses") = 1 Then

                                                ' Example: monthly billing with an end date in month
                                                ' 7 gives period 7.
                                                bimLectura = fechaHastaMcp.Month
                                            Else

                                                ' For two-month billing, months 1–2 give period 1,
                                                ' and so on up to months 11–12, which give period 6.
                                                ' For example, July gives 4.
                                                Select Case fechaHastaMcp.Month
                                                    Case 1 To 2
                                                        bimLectura = 1
                                                    Case 3 To 4
                                                        bimLectura = 2
                                                    Case 5 To 6
                                                        bimLectura = 3
                                                    Case 7 To 8
                                                        bimLectura = 4
                                                    Case 9 To 10
                                                        bimLectura = 5
                                                    Case 11 To 12
                                                        bimLectura = 6
                                                End Select
                                            End If
                                            If AltasDirectas(CodigoEmpresa) = 1 Then
                                                ' conLectura is set only on this path, so
                                                ' GrabarLecturasIniciales runs only for a
                                                ' subscriber's first reading.
                                                conLectura = True
                                            End If

                                        Else
                                            dv.RowFilter = "Codigo=4"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 4
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                            ' Without AltasDirectas, a subscriber with no readings
                                            ' gets incident 4 and no reading.
                                            continuar = False

                                        End If

                                    End If
                                    ' dtcoLectura is replaced by a new table before the reading is
                                    ' written.
                                    dtcoLectura.Dispose()

                                    ' Incident 7 is raised when every IVA rate is zero.
                                    If IVA1 = 0 And IVA = 0 And IVA2 = 0 Then
                                        ' IVA equals IVA1 and IVA2 is never changed from 0 in this
                                        ' method, so the test comes down to IVA1 = 0. Example: an
                                        ' invoice with no 0007 concept has IVA1 0 and raises
                                        ' incident 7.
                                        dv.RowFilter = "Codigo=7"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 7
                                        End If
                                        textoIncidencias += dv(0)("Texto") & ". "
                                    End If

                                    ' Only aparato values "CA" or "CC" trigger the serial
                                    ' check against the subscriber's meter in Contadores.
                                    ' ExecuteScalar returns Nothing when there is no such row,
                                    ' and the check is then skipped.
                                    If numSerieMedidor1 = "CA" Or numSerieMedidor1 = "CC" Then
                                        If medidor(0)("numseriemedidor") IsNot Nothing Then
                                            ' Contadores is searched with the same company,
                                            ' subscriber, TipoAparato 1 and ClaseAparato 1 used
                                            ' when a meter row is created above.
                                            Dim comandomedidor As SqlCommand = New SqlCommand("Select numero from contadores where empresa=" & CodigoEmpresa & " and TipoAparato=1 and ClaseAparato=1 and Abonado=" & CodAbonado, db)
                                            ' When several rows match, ExecuteScalar returns the
                                            ' first row's numero.
                                            Dim numeroAparato As Object = comandomedidor.ExecuteScalar
                                            If numeroAparato IsNot Nothing Then
                                                ' An exact match skips the trimming below.
                                                If numeroAparato <> medidor(0).Item("numseriemedidor") Then

                                                    Dim numeroAparatoOK, numeroAparatoFT As String
                                                    numeroAparatoOK = numeroAparato
                                                    numeroAparatoFT = medidor(0).Item("numseriemedidor")
                                                    ' Serials are compared without leading zeros, so
                                                    ' "000123" and "123" count as the same device.
                                                    numeroAparatoOK = numeroAparatoOK.TrimStart("0"c)
                                                    numeroAparatoFT = numeroAparatoFT.TrimStart("0"c)

                                                    ' Example: "00123" in Contadores and "123" in the
                                                    ' XML trim to the same text, so no incident is
                                                    ' raised.
                                                    If numeroAparatoOK <> numeroAparatoFT Then

                                                        dv.RowFilter = "Codigo=8"
                                                        If codigoIncidencia = 0 Then
                                                            codigoIncidencia = 8
                                                        End If
                                                        ' Incident 8 only records the mismatch. It does not
                                                        ' change continuar.
                                                        textoIncidencias += dv(0)("Texto") & ". "

                                                    End If


                                                End If
                                            End If

                                        End If

                                    End If

                                    ' Incident 11 is raised for two-month subscribers when the
                                    ' company sets ClientesBIMLecturaMES to 1 and the invoice
                                    ' spans fewer than 45 days.
                                    If meses = 2 Then

                                        ' ClientesBIMLecturaMES is read once per invoice, only for
                                        ' two-month subscribers.
                                        Dim coma1 As SqlCommand = New SqlCommand("SELECT ClientesBIMLecturaMES FROM empresa where codigoempresa = " & CodigoEmpresa, db)
                                        Dim con2 As Object = coma1.ExecuteScalar
                                        If Not IsDBNull(con2) Then
                                            If con2 = 1 Then
                                                ' Example: a 30-day reading window on a two-month
                                                ' subscriber whose company has ClientesBIMLecturaMES
                                                ' 1 raises incident 11.
                                                If Math.Abs(DateDiff(DateInterval.Day, fechaDesdeMcp, fechaHastaMcp)) < 45 Then
                                                    dv.RowFilter = "Codigo=11"
                                                    If codigoIncidencia = 0 Then
                                                        codigoIncidencia = 11
                                                    End If
                                                    textoIncidencias += dv(0)("Texto") & ". "
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Incident 13 is raised when the subscriber's tariff from
                                    ' getTarifaXML differs from the invoice's tipopeaje.
                                    If getTarifaXML(dtT1.Rows(0)("CodAbonado").ToString) <> tarifa Then
                                        ' Incident 13 only records the mismatch. The XML tariff is
                                        ' still the one stored on the receipt.
                                        dv.RowFilter = "Codigo=13"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 13
                                        End If
                                        textoIncidencias += dv(0)("Texto") & ". "
                                    End If

                                    ' Incident 14 is raised for a non-zero meter adjustment.
                                    ' Its text carries the first non-zero codajuste and the
                                    ' total, for example "3-<text>-(12,5). ".
                                    If ajuste2 <> 0 Then
                                        dv.RowFilter = "Codigo=14"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 14
                                        End If

                                        ' num takes the first non-blank codajuste among the
                                        ' meters. It stays 0 when the meter table has no ajuste
                                        ' column.
                                        Dim num As Integer = 0
                                        For Each row2 As DataRow In medidor

                                            If num = 0 Then
                                                If Documento.Tables("medidor").Columns.Contains("ajuste") Then
                                                    If Trim(row2("codajuste")) <> "" Then
                                                        ' codajuste is text converted to the Integer num, so
                                                        ' a non-numeric code throws and ends the run.
                                                        num = row2("codajuste")
                                                    Else
                                                        num = 0
                                                    End If
                                                End If
                                            End If
                                        Next

                                        textoIncidencias += num & "-" & dv(0)("Texto") & "-(" & ajuste2 & "). "

                                    End If
                                    ' The incident is stored before continuar is tested.
                                    ' PseudoFactura is matched with '=', so a FacturasXML row
                                    ' with no pseudo-invoice must hold '' rather than NULL to
                                    ' be updated.
                                    Dim comandoUpdate As SqlCommand = New SqlCommand("Update FacturasXML SET CodigoIncidencia=@incidencia, TextoIncidencia=@textoIncidencia where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@Pseudofactura", db)

                                    ' The invoice number comes from the XML element, while
                                    ' pseudoFactura is the value read from it earlier.
                                    comandoUpdate.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = dsObj_Factura("numfactura")
                                    comandoUpdate.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = emp_emisora
                                    ' The incident code is sent as text into the NVarChar
                                    ' parameter.
                                    comandoUpdate.Parameters.Add("@incidencia", SqlDbType.NVarChar).Value = codigoIncidencia
                                    comandoUpdate.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                    comandoUpdate.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    comandoUpdate.Parameters.Add("@pseudofactura", SqlDbType.NVarChar).Value = pseudoFactura

                                    ' The incident update runs only when readings are handled, so
                                    ' an invoice skipped by NoGrabarLectura or inspection keeps
                                    ' the incident it had.
                                    comandoUpdate.ExecuteNonQuery()

                                    If continuar Then

                                        ' Readings are written only for type "N" invoices.
                                        If tipoFactura = "N" Then

                                            ' The reading is searched for the exact computed year
                                            ' and period of this subscriber.
                                            scoLectura = New SqlCommand("Select * from Lecturas where Empresa=" & CodigoEmpresa & " and AñoLectura=" & anyoLectura & " and BimLectura=" & bimLectura & " and CodAbonado=" & dtT1(0)("CodAbonado") & "", db)
                                            dacoLectura = New SqlDataAdapter(scoLectura)
                                            cmbcoLectura = New SqlCommandBuilder(dacoLectura)
                                            dtcoLectura = New DataTable
                                            dacoLectura.Fill(dtcoLectura)

                                            If dtcoLectura.Rows.Count <> 0 Then

                                                ' An existing reading for the same period is
                                                ' replaced only if the user answers Yes. On No,
                                                ' neither the reading nor the extra lines are
                                                ' written.
                                                If MsgBox("Ya existe lectura en el Cliente " & dtT1(0)("CodAbonado") & " ¿Desea sobreescribirla?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                                    scoLectura = New SqlCommand("delete from Lecturas where Empresa=" & CodigoEmpresa & " and AñoLectura=" & anyoLectura & " and BimLectura=" & bimLectura & " and CodAbonado=" & dtT1(0)("CodAbonado") & "", db)
                                                    ' The delete uses the same key as the search, so
                                                    ' only the period about to be rewritten is removed.
                                                    scoLectura.ExecuteNonQuery()

                                                    scoLectura = New SqlCommand("Select * from Lecturas where Empresa=" & CodigoEmpresa & " and AñoLectura=" & anyoLectura & " and BimLectura=" & bimLectura & " and CodAbonado=" & dtT1(0)("CodAbonado") & "", db)
                                                    dacoLectura = New SqlDataAdapter(scoLectura)
                                                    cmbcoLectura = New SqlCommandBuilder(dacoLectura)
                                                    dtcoLectura = New DataTable
                                                    ' After the delete this query returns no rows. It
                                                    ' supplies the schema and the INSERT for the new
                                                    ' reading.
                                                    dacoLectura.Fill(dtcoLectura)

                                                End If

                                            End If

                                            ' When the user answered No, dtcoLectura still holds
                                            ' the existing reading, so this test fails and nothing
                                            ' is written.
                                            If dtcoLectura.Rows.Count = 0 Then
                                                Dim dr1 As DataRow = dtcoLectura.NewRow
                                                dr1("Empresa") = CodigoEmpresa
                                                dr1("CodAbonado") = dtT1(0)("CodAbonado")
                                                ' The end of the window becomes FechaLectura, and
                                                ' its start, after any one-day move, becomes
                                                ' FechaLecturaAnt.
                                                dr1("FechaLectura") = fechaHastaMcp
                                                dr1("FechaLecturaAnt") = fechaDesdeMcp
                                                dr1("AñoLectura") = anyoLectura
                                                dr1("BimLectura") = bimLectura

                                                ' Readings and consumption are stored without the
                                                ' sign rule, since readings are written only for
                                                ' type "N" invoices.
                                                dr1("P1ActivaActual") = lectura_activa_act
                                                dr1("P1ActivaAnterior") = lectura_activa_ant
                                                dr1("P1ActivaConsumo") = consumo_activa
                                                ' P1Activa is the additional consumption plus the
                                                ' adjustment, so 150 and −10 give 140. When that sum
                                                ' is non-zero, the reading is marked as an extra
                                                ' line with Signo "+" and TipoExtra "K".
                                                dr1("P1Activa") = contadorActiva + ajuste
                                                ' The conversion factor and kWh of the additional
                                                ' meters go to their own columns.
                                                dr1("FactorConversionAdicional") = factor_conversion
                                                dr1("ConsumokWhAdicional") = kwh
                                                Try
                                                    ' As on the receipt, qdaplicado is rounded to a
                                                    ' whole number, and any failure stores 0.
                                                    dr1("CaudalConsumido") = CInt(medidor(0).Item("qdaplicado").ToString.Replace(".", ","))
                                                Catch
                                                    dr1("CaudalConsumido") = 0
                                                End Try


                                                ' FactorConversion and ConsumokWh always come from
                                                ' the first meter.
                                                dr1("FactorConversion") = medidor(0).Item("factorconver").ToString.Replace(".", ",")
                                                dr1("ConsumokWh") = medidor(0).Item("consumokwh").ToString.Replace(".", ",")
                                                ' Example: contadorActiva 150 and ajuste −150 sum to
                                                ' 0, so neither Signo nor TipoExtra nor Texto is
                                                ' written.
                                                If Not contadorActiva + ajuste = 0 Then
                                                    If textoSegundoAparato <> "" Then
                                                        Try
                                                            ' Leading zeros are removed from the second serial
                                                            ' before it goes into Texto.
                                                            Do While Mid(textoSegundoAparato, 1, 1) = "0"
                                                                ' The loop stops at the first character that is not
                                                                ' "0". An all-zero serial becomes empty, leaving
                                                                ' "Segundo Aparato " as the text.
                                                                textoSegundoAparato = Mid(textoSegundoAparato, 2)
                                                            Loop
                                                        Catch ex As Exception

                                                        End Try
                                                        ' Texto is written only when the serials differ and
                                                        ' the extra sum is non-zero.
                                                        dr1("Texto") = "Segundo Aparato " & textoSegundoAparato

                                                    End If
                                                    ' Signo and TipoExtra are written even without a
                                                    ' second serial, whenever the extra sum is non-zero.
                                                    dr1("Signo") = "+"

                                                    dr1("TipoExtra") = "K"

                                                End If

                                                ' tipolec "0" maps to Señal "E" and "2" maps to "C".
                                                ' Any other value leaves Señal unset.
                                                Select Case tipoLectura
                                                    Case "0"
                                                        ' A tipolec of "0" stores Señal "E".
                                                        dr1("Señal") = "E"

                                                    Case "2"
                                                        dr1("Señal") = "C"

                                                End Select

                                                ' The row is added locally first and is sent to the
                                                ' database by Update below.
                                                dtcoLectura.Rows.Add(dr1)

                                                ' GrabarLecturasIniciales receives the table before
                                                ' Update, while the new row is still pending.
                                                If conLectura Then
                                                    ' The table passed holds only the new reading at
                                                    ' index 0, which is the row GrabarLecturasIniciales
                                                    ' reads for CodAbonado, FechaLecturaAnt and the
                                                    ' previous P1 to P6 readings.
                                                    GrabarLecturasIniciales(dtcoLectura)
                                                End If
                                                ' This INSERT runs after the initial reading has
                                                ' already been written through its own commands.
                                                dacoLectura.Update(dtcoLectura)

                                                ' Concepts that have no field of their own become
                                                ' extra lines for the reading period in
                                                ' FacturasMLLineasAdicionales.
                                                Dim selectLin1 As String = "Select * from FacturasMLLineasAdicionales where empresa=@Empresa and Cliente=@Cliente and AñoAFacturar=@Año and MesAFacturar=@Mes order by Linea"
                                                Dim scoLin1 As SqlCommand = New SqlCommand(selectLin1, db)
                                                scoLin1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                                ' Lines are keyed by company, subscriber and the
                                                ' year and period of the new reading, not by
                                                ' invoice.
                                                scoLin1.Parameters.Add("@cliente", SqlDbType.Int).Value = CodAbonado
                                                scoLin1.Parameters.Add("@año", SqlDbType.Int).Value = anyoLectura
                                                scoLin1.Parameters.Add("@mes", SqlDbType.Int).Value = bimLectura
                                                Dim dacoLin1 As SqlDataAdapter = New SqlDataAdapter(scoLin1)
                                                Dim cmbcoLin1 As SqlCommandBuilder = New SqlCommandBuilder(dacoLin1)
                                                Dim dtcoLin1 As New DataTable
                                                dacoLin1.Fill(dtcoLin1)

                                                Dim numeroLinea As Long
                                                ' numeroLinea starts at 1 when the period has no
                                                ' extra lines yet.
                                                If dtcoLin1.Rows.Count = 0 Then
                                                    numeroLinea = 1
                                                Else
                                                    numeroLinea = dtcoLin1.Rows(dtcoLin1.Rows.Count - 1)("Linea") + 1
                                                End If
                                                For Each row2 As DataRow In ds_conceptos

                                                    ' These are the concepts already carried in the
                                                    ' receipt fields, plus 0007, 0008 and 0000. Amounts
                                                    ' of zero are skipped as well.
                                                    If row2("codconcepto") <> "0003" And row2("codconcepto") <> "0014" And row2("codconcepto") <> "0017" And row2("codconcepto") <> "0016" And
                                                       row2("codconcepto") <> "1911" And row2("codconcepto") <> "1912" And row2("codconcepto") <> "1928" And row2("codconcepto") <> "1936" And
                                                       row2("codconcepto") <> "0007" And row2("codconcepto") <> "0008" And row2("codconcepto") <> "0000" Then

                                                        ' CDbl of an empty importe throws, and the run ends.
                                                        If CDbl(row2("importe").ToString.Replace(".", ",")) = 0 Then

                                                        Else

                                                            Dim rowLin1 As DataRow = dtcoLin1.NewRow
                                                            rowLin1("Empresa") = CodigoEmpresa
                                                            rowLin1("Cliente") = CodAbonado
                                                            rowLin1("AñoAfacturar") = anyoLectura
                                                            rowLin1("MesAFacturar") = bimLectura
                                                            ' numeroLinea grows only when a line is actually
                                                            ' added.
                                                            rowLin1("linea") = numeroLinea
                                                            numeroLinea = numeroLinea + 1
                                                            ' The line's description is the concept text from
                                                            ' the XML.
                                                            rowLin1("Descripcion") = row2("desconcepto")
                                                            ' Cantidad rounds unidad to whole units, and 0
                                                            ' becomes 1. PrecioUnitario and Importe both take
                                                            ' the concept amount.
                                                            rowLin1("Cantidad") = Datos.RoundSys(row2("unidad").ToString.Replace(".", ","), 0)
                                                            ' A quantity of 0 after rounding is stored as 1.
                                                            If rowLin1("Cantidad") = 0 Then
                                                                rowLin1("Cantidad") = 1
                                                            End If
                                                            ' The unit price is the whole concept amount, not
                                                            ' the amount divided by the quantity.
                                                            rowLin1("PrecioUnitario") = row2("importe").ToString.Replace(".", ",")
                                                            rowLin1("Importe") = row2("importe").ToString.Replace(".", ",")
                                                            dtcoLin1.Rows.Add(rowLin1)

                                                            ' Update inside the loop sends only rows still in
                                                            ' the Added state, so each concept is inserted once.
                                                            dacoLin1.Update(dtcoLin1)
                                                        End If

                                                    End If
                                                Next

                                            End If

                                        End If

                                    End If

                                End If

                                Dim nombreFicg As Object

                                ' NombreFichero is cut to 200 characters before both the
                                ' lookup and the insert.
                                If row("Nombre Fichero").ToString.Length < 200 Then
                                    nombreFicg = row("Nombre Fichero")
                                Else
                                    ' Example: a 250-character file name is stored and searched
                                    ' with its first 200 characters.
                                    nombreFicg = row("Nombre Fichero").ToString.Substring(0, 200)
                                End If

                                ' There is one control row per CUPS, import date, file name,
                                ' invoice number and pseudo number, so running the import
                                ' again adds nothing.
                                Dim cmdContGr As SqlCommand = New SqlCommand("select * from ControlClientesDFacturas where empresa=" & CodigoEmpresa & " and CUPS=@cups and FechaImportacion=@fechaImportacion" &
                                             " and NombreFichero=@nombreFichero and NumFactura=@NumFactura and PseudoFactura=@Pseudofactura", db)
                                ' Concatenating with "" turns a DBNull CUPS into an empty string.
                                cmdContGr.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "" & row("CUPS")
                                ' The import date is sent as text in the string form of the grid
                                ' value.
                                cmdContGr.Parameters.Add("@fechaImportacion", SqlDbType.NVarChar).Value = "" & row("Fecha Importacion")
                                cmdContGr.Parameters.Add("@nombreFichero", SqlDbType.NVarChar).Value = nombreFicg
                                ' When the toll invoice was inserted in this run, numfactura is
                                ' the stripped number. Otherwise it is still the grid's number.
                                cmdContGr.Parameters.Add("@numfactura", SqlDbType.NVarChar).Value = numfactura
                                cmdContGr.Parameters.Add("@pseudofactura", SqlDbType.NVarChar).Value = pseudoFactura
                                Dim adpContGra As SqlDataAdapter = New SqlDataAdapter(cmdContGr)
                                Dim cmdbContGra As SqlCommandBuilder = New SqlCommandBuilder(adpContGra)
                                Dim dtD As DataTable = New DataTable
                                ' dtD either is empty, in which case the control row is added, or
                                ' holds the existing row, which is left unchanged.
                                adpContGra.Fill(dtD)

                                If dtD.Rows.Count = 0 Then

                                    Dim dtRowClientesDFacturas As DataRow

                                    dtRowClientesDFacturas = dtD.NewRow
                                    dtRowClientesDFacturas("Empresa") = CodigoEmpresa
                                    ' The control row stores the CUPS from the grid row, not the
                                    ' one in the XML.
                                    dtRowClientesDFacturas("CUPS") = row("CUPS")
                                    dtRowClientesDFacturas("FechaImportacion") = row("Fecha Importacion")
                                    dtRowClientesDFacturas("NombreFichero") = nombreFicg
                                    ' cliente is the matched subscriber's CodAbonado.
                                    dtRowClientesDFacturas("cliente") = CodAbonado
                                    ' A row without a pseudo-invoice stores an empty string here.
                                    dtRowClientesDFacturas("PSeudoFactura") = pseudoFactura
                                    ' Inspection invoices carry no reading dates.
                                    If facturaInspeccion = False Then
                                        dtRowClientesDFacturas("FechaLectura") = fechaHastaMcp
                                        dtRowClientesDFacturas("FechaLecturaAnt") = fechaDesdeMcp
                                    End If
                                    ' The invoice date comes from the XML fecfactura.
                                    dtRowClientesDFacturas("FechaFactura") = fechaFactura
                                    dtRowClientesDFacturas("NumFactura") = numfactura
                                    ' Importe follows the sign rule, using ImporteTotal after any
                                    ' change of sign for a type "A" invoice.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then dtRowClientesDFacturas("Importe") = -ImporteTotal Else dtRowClientesDFacturas("Importe") = ImporteTotal
                                    dtRowClientesDFacturas("TipoFactura") = clase_fact
                                    ' TipoFichero receives the message type from the header's
                                    ' codtipomensaje.
                                    dtRowClientesDFacturas("TipoFichero") = nombre_fichero
                                    dtRowClientesDFacturas("Distribuidora") = emp_emisora
                                    dtRowClientesDFacturas("Comercializadora") = emp_destino
                                    ' Incidencia stores the code as it stands after this run's
                                    ' checks, including a code 10 kept from before.
                                    dtRowClientesDFacturas("Incidencia") = codigoIncidencia
                                    ' Every new control row starts with Cerrado "N".
                                    dtRowClientesDFacturas("Cerrado") = "N"
                                    dtRowClientesDFacturas("P1AnteriorActiva") = lectura_activa_ant
                                    dtRowClientesDFacturas("P1ActualActiva") = lectura_activa_act
                                    ' The readings are stored as they are, and the consumption
                                    ' follows the sign rule.
                                    If tipoFactura = "A" And ImporteTotal >= 0 Then dtRowClientesDFacturas("P1ConsumoActiva") = -consumo_activa Else dtRowClientesDFacturas("P1ConsumoActiva") = consumo_activa

                                    dtRowClientesDFacturas("TipoFactura") = clase_fact
                                    Select Case tipoLectura
                                        Case "0"
                                            dtRowClientesDFacturas("Señal") = "E"

                                        Case "2"
                                            dtRowClientesDFacturas("Señal") = "C"
                                    End Select

                                    dtD.Rows.Add(dtRowClientesDFacturas)
                                    ' The command builder generates the INSERT from the
                                    ' control-row query.
                                    adpContGra.Update(dtD)

                                End If

                                ' The key for the Procesado mark is read again from the XML,
                                ' so it uses the invoice number as the file has it.
                                Dim numFac As String = dsObj_Factura("numfactura")
                                Dim numPseudofac As String
                                Try
                                    ' DBNull and a missing column both leave an empty pseudo
                                    ' number, which matches rows stored with ''.
                                    numPseudofac = dsObj_Factura("NumPseudoFactura").ToString
                                Catch ex As Exception
                                    numPseudofac = ""
                                End Try

                                ' The issuer code is read from the header again and converted to
                                ' an Integer.
                                Dim codEmisora As Integer = dsObj_Cabecera.Item("empresaemisora")

                                Dim cmdbUpdate As SqlCommand
                                ' Procesado is set whether or not the reading was written.
                                cmdbUpdate = New SqlCommand("Update FacturasXML SET Estado='Procesado' where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)

                                cmdbUpdate.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                ' The issuer code is sent as text to match codEmisora.
                                cmdbUpdate.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                cmdbUpdate.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdbUpdate.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = numPseudofac
                                cmdbUpdate.ExecuteNonQuery()


                                Dim docAceptado As New Xml.XmlDocument
                                docAceptado.XmlResolver = Nothing
                                ' The saved file is re-serialised from the stored text rather than
                                ' copied from a file on disk.
                                docAceptado.LoadXml(row("Fichero"))

                                ' Accepted files go under AppPath(True) in
                                ' FacturasXML\<year>-<month>\<year>-<month>-<day>\Aceptados.
                                ' Month and day are not zero-padded, so 5 March gives folders
                                ' ending in "-3" and "-3-5".
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                    ' The Aceptados folder for the day is created only when it
                                    ' does not exist yet.
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                End If

                                ' XmlDocument.Save overwrites a file of the same name in the
                                ' day's folder.
                                docAceptado.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados\" & row("Nombre Fichero"))

                            End If

                        Else
                            ' Invoice without meters: it is stored as a miscellaneous invoice
                            ' with one line per concept and then filed as accepted.
                            emp_emisora = 0
                            ' The incident code is reset to 0 for the miscellaneous path, whatever
                            ' was stored.
                            codigoIncidencia = 0
                            clase_fact = ""
                            id_remesa = ""
                            codigoSolicitud = ""
                            cups = ""
                            CodAbonado = 0
                            numfactura = ""
                            ' Nothing gives fechaFactura the default Date until it is read from
                            ' the XML below.
                            fechaFactura = Nothing
                            BaseImponible = 0
                            IVA1 = 0
                            CuotaIva = 0
                            BaseAux2 = 0
                            IVAAux2 = 0
                            CuotaAux2 = 0
                            ImporteTotal = 0
                            Dim c As String = ""
                            Dim importeLinea As Double = 0
                            Dim cuotaLinea As Double = 0


                            ' The same header issuer code is stored as Distribuidora on the header
                            ' and its lines.
                            emp_emisora = dsObj_Cabecera.Item("empresaemisora")
                            ' clase_fact is read here but not stored on the miscellaneous invoice.
                            clase_fact = dsObj_Factura("tipofactura")
                            Try
                                id_remesa = dsObj_Factura("idremesa")
                            Catch ex As Exception
                                ' As above, a missing or DBNull idremesa stores "0".
                                id_remesa = 0
                            End Try

                            ' The CUPS is trimmed and cut to 20 characters, so shorter values
                            ' are accepted here.
                            cups = dsObj_Factura("cups")
                            ' The CUPS is trimmed before being cut, so trailing blanks do not
                            ' count towards its length.
                            cups = Trim(cups)

                            If cups.Length > 20 Then
                                cups = cups.Substring(0, 20)
                            End If

                            ' Here the invoice number comes from the XML, not from the grid.
                            numfactura = dsObj_Factura("numfactura")
                            fechaFactura = CType(dsObj_Factura("fecfactura"), Date)

                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0007" Then
                                    BaseImponible = row3.Item("importe").ToString.Replace(".", ",")
                                    ' The rate is rounded to a whole number by CInt.
                                    IVA1 = CInt(row3.Item("porcentajeimpcto").ToString.Replace(".", ","))
                                    Exit For
                                End If
                            Next

                            For Each row3 As DataRow In ds_conceptos
                                If row3.Item("codconcepto") = "0008" Then
                                    ' Only the first 0008 amount is read, and it is not stored on
                                    ' the header.
                                    CuotaIva = row3.Item("importe").ToString.Replace(".", ",")
                                    Exit For
                                End If
                            Next

                            ' The XML total is stored as Total on the header, without any sign
                            ' rule.
                            ImporteTotal = dsObj_Factura("importetotal").ToString.Replace(".", ",")

                            ' Active subscribers are searched first, then dropped ('Baja')
                            ' ones. dt(0) throws when neither has the CUPS, and the run ends.
                            Dim selT1 As String = "Select Abonados.CodAbonado,Abonados.AcFactura,Abonados.PeriodoFacturacion,Periodos.meses,Abonados.TarifaPeaje,isnull(Abonados.EmpPeaje,0) as EmpPeaje,Abonados.acfactura " +
                               ",Abonados.NombreAbonado,Abonados.Domicilio,Domicilios.NombreCalle,Abonados.NumDomicilio,Abonados.Ciudad,Ciudades.[texto-ciudad],Abonados.cnae,Abonados.poliza" +
                               ",Abonados.CentroTransformacion,Abonados.Circuito,Abonados.Modo,Abonados.extnumerodomici1,Abonados.NCC_ACTI,Abonados.N_CC_REAC,Abonados.Cteacti,Abonados.Cte_Reac,Abonados.MAXISN,Abonados.CTE_MAXI,Abonados.DistriPostal,Abonados.cups,abonados.ampextension1" +
                               ", Abonados.SinConsumo from ((Abonados left join Periodos on Abonados.empresa=Periodos.empresa and Abonados.PeriodoFacturacion=Periodos.Tipo) " +
                               "left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.Ciudad and Abonados.Domicilio=Domicilios.Codigo) " +
                               "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.Ciudad=Ciudades.Codigo" +
                               " where Abonados.empresa=" & CodigoEmpresa & " and left(Abonados.cups, 20) =@cups and Abonados.CondAbo='Alta' order by CodAbonado"

                            Dim comando As New SqlCommand(selT1, db)
                            comando.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                            ' CommandTimeout 0 lets the subscriber search run without a time
                            ' limit.
                            comando.CommandTimeout = 0
                            Dim adp As SqlDataAdapter = New SqlDataAdapter(comando)
                            Dim cmb = New SqlCommandBuilder(adp)
                            Dim dt As New DataTable
                            adp.Fill(dt)

                            ' The fallback looks only at subscribers whose CondAbo is 'Baja'.
                            ' Other conditions are not searched.
                            If dt.Rows.Count = 0 Then
                                selT1 = "Select Abonados.CodAbonado,Abonados.AcFactura,Abonados.PeriodoFacturacion,Periodos.meses,Abonados.TarifaPeaje,isnull(Abonados.EmpPeaje,0) as EmpPeaje,Abonados.acfactura " +
                               ",Abonados.NombreAbonado,Abonados.Domicilio,Domicilios.NombreCalle,Abonados.NumDomicilio,Abonados.Ciudad,Ciudades.[texto-ciudad],Abonados.cnae,Abonados.poliza" +
                               ",Abonados.CentroTransformacion,Abonados.Circuito,Abonados.Modo,Abonados.extnumerodomici1,Abonados.NCC_ACTI,Abonados.N_CC_REAC,Abonados.Cteacti,Abonados.Cte_Reac,Abonados.MAXISN,Abonados.CTE_MAXI,Abonados.DistriPostal,Abonados.cups,abonados.ampextension1" +
                                ", Abonados.SinConsumo from ((Abonados left join Periodos on Abonados.empresa=Periodos.empresa and Abonados.PeriodoFacturacion=Periodos.Tipo) " +
                               "left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.Ciudad and Abonados.Domicilio=Domicilios.Codigo) " +
                               "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.Ciudad=Ciudades.Codigo" +
                               " where Abonados.empresa=" & CodigoEmpresa & " and left(Abonados.cups, 20) =@cups and Abonados.CondAbo='Baja' order by CodAbonado"

                                comando = New SqlCommand(selT1, db)
                                comando.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                                comando.CommandTimeout = 0
                                adp = New SqlDataAdapter(comando)
                                cmb = New SqlCommandBuilder(adp)

                                dt = New DataTable
                                adp.Fill(dt)
                            End If

                            ' dt(0) reads the first subscriber found. When neither search found
                            ' one it throws and ends the run.
                            CodAbonado = dt(0)("CodAbonado")

                            If codigoIncidencia = 0 Then

                                Dim cmd3 As SqlCommand
                                Dim adp3 As SqlDataAdapter
                                Dim cmb3 As SqlCommandBuilder
                                Dim dt3 As DataTable
                                ' The header is keyed by company, subscriber, invoice number
                                ' and date. The date is passed as the text CStr gives for
                                ' fechaFactura.
                                cmd3 = New SqlCommand("Select * from FacturasVariosXML where empresa=" & CodigoEmpresa & " and Cliente=" & CodAbonado & " and NumFactu=@numFactu and Fecha=@fecha", db)
                                cmd3.Parameters.Add("@numFactu", SqlDbType.NVarChar).Value = numfactura
                                ' The date is sent as the text CStr gives for fechaFactura in the
                                ' current culture.
                                cmd3.Parameters.Add("@fecha", SqlDbType.NVarChar).Value = CStr(fechaFactura)
                                adp3 = New SqlDataAdapter(cmd3)
                                cmb3 = New SqlCommandBuilder(adp3)

                                dt3 = New DataTable
                                ' dt3 either is empty or holds the existing header. Only an empty
                                ' result leads to the header and its lines being inserted.
                                adp3.Fill(dt3)

                                ' When the header already exists, neither it nor any lines are
                                ' written, but the invoice is still marked Procesado and filed.
                                If dt3.Rows.Count = 0 Then
                                    Dim dr3 As DataRow = dt3.NewRow

                                    dr3("Empresa") = CodigoEmpresa
                                    dr3("Cliente") = CodAbonado
                                    dr3("NumFactu") = numfactura
                                    dr3("Fecha") = fechaFactura

                                    dr3("Distribuidora") = emp_emisora
                                    ' The header's Base and Iva come from the first 0007 concept.
                                    dr3("Base") = BaseImponible
                                    dr3("Iva") = IVA1
                                    dr3("Total") = ImporteTotal
                                    dr3("Remesa") = id_remesa
                                    ' codigoSolicitud is always the empty string set at the start
                                    ' of this branch.
                                    dr3("codigoSolicitud") = codigoSolicitud
                                    dt3.Rows.Add(dr3)

                                    ' The header is inserted before its lines, and through its own
                                    ' adapter.
                                    adp3.Update(dt3)

                                    Dim cmd4 As SqlCommand
                                    Dim adp4 As SqlDataAdapter
                                    Dim cmb4 As SqlCommandBuilder
                                    Dim dt4 As DataTable

                                    ' This query gives dt4 the table's columns so the command
                                    ' builder can generate the insert.
                                    cmd4 = New SqlCommand("Select * from FacturasVariosLineasXML where empresa=0", db)
                                    adp4 = New SqlDataAdapter(cmd4)
                                    cmb4 = New SqlCommandBuilder(adp4)

                                    dt4 = New DataTable
                                    ' dt4 starts with the line table's columns. Each concept's row
                                    ' is added to it and inserted as it goes.
                                    adp4.Fill(dt4)

                                    ' Line numbers restart at 1 for each invoice.
                                    Dim numeroLinea As Long = 1

                                    ' Every concept is considered, including those that have
                                    ' fields of their own on the receipt in the reading path.
                                    For Each row2 As DataRow In ds_conceptos

                                        ' Every concept except 0007, 0008 and 0000 becomes a
                                        ' line.
                                        If row2("codconcepto") <> "0007" And row2("codconcepto") <> "0008" And row2("codconcepto") <> "0000" Then

                                            Dim dr4 As DataRow = dt4.NewRow
                                            c = ""
                                            ' The concept code is stored on the line as Concepto.
                                            c = row2("codconcepto")

                                            dr4("Empresa") = CodigoEmpresa
                                            dr4("Cliente") = CodAbonado
                                            dr4("NumFactu") = numfactura
                                            dr4("Fecha") = fechaFactura

                                            dr4("Distribuidora") = emp_emisora
                                            dr4("linea") = numeroLinea
                                            numeroLinea = numeroLinea + 1
                                            dr4("Concepto") = c
                                            dr4("Descripcion") = row2("desconcepto")
                                            ' Cantidad is unidad rounded through Datos.RoundSys
                                            ' with 0 decimals. Unlike the extra reading lines, a
                                            ' result of 0 is stored as 0.
                                            dr4("Cantidad") = Datos.RoundSys(row2("unidad").ToString.Replace(".", ","), 0)
                                            dr4("Importe") = row2("importe").ToString.Replace(".", ",")
                                            ' BaseImponible and IVA1 are reused for each line
                                            ' once the header has been written.
                                            BaseImponible = row2("importe").ToString.Replace(".", ",")
                                            ' Each line takes its own rate, and a non-numeric
                                            ' porcentajeimpcto throws and ends the run.
                                            IVA1 = CInt(row2("porcentajeimpcto").ToString.Replace(".", ","))
                                            dr4("iva") = IVA1
                                            ' total is set only when the rate is not zero. For
                                            ' example, 100 at 21 % gives 121.
                                            If IVA1 <> 0 Then dr4("total") = BaseImponible + Datos.RoundSys(BaseImponible * IVA1 / 100, 2)


                                            dt4.Rows.Add(dr4)

                                            ' As with the extra reading lines, Update inside the
                                            ' loop sends only the newly added row.
                                            adp4.Update(dt4)

                                        End If

                                    Next

                                End If

                                ' The Procesado key is read from the XML, with the number and
                                ' pseudo number as the file has them.
                                Dim pseudo As String = dsObj_Factura("numfactura")
                                Dim pseudoV As String
                                Try
                                    pseudoV = dsObj_Factura("NumPseudoFactura").ToString
                                Catch ex As Exception
                                    pseudoV = ""
                                End Try

                                Dim emp_emisora1 As Integer = dsObj_Cabecera.Item("empresaemisora")
                                Dim cmdbFact As SqlCommand
                                ' The state update is keyed by company, invoice number, issuer
                                ' code and pseudo number.
                                cmdbFact = New SqlCommand("Update FacturasXML SET Estado='Procesado' where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)
                                cmdbFact.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = pseudo
                                cmdbFact.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = emp_emisora1
                                cmdbFact.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdbFact.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoV
                                cmdbFact.ExecuteNonQuery()

                                Dim docAceptado As New Xml.XmlDocument
                                docAceptado.XmlResolver = Nothing
                                docAceptado.LoadXml(row("Fichero"))

                                ' Miscellaneous invoices are filed under FacturasVariosXML instead
                                ' of FacturasXML.
                                If Not Directory.Exists(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                End If

                                ' Save overwrites a file of the same name in the day's folder.
                                docAceptado.Save(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados\" & row("Nombre Fichero"))

                            Else
                                Dim numFac As String = dsObj_Factura("numfactura")

                                Dim numPseudofac As String
                                Dim codEmisora As String
                                Dim cmbUpdate As SqlCommand
                                Dim docRechazado As Xml.XmlDocument
                                Try
                                    numPseudofac = dsObj_Factura("NumPseudoFactura").ToString
                                Catch ex As Exception
                                    numPseudofac = ""
                                End Try

                                ' The issuer code is converted to text for the update parameter.
                                codEmisora = dsObj_Cabecera.Item("empresaemisora")

                                cmbUpdate = New SqlCommand("Update FacturasXML SET Estado='Rechazado' where NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)
                                cmbUpdate.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                cmbUpdate.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                cmbUpdate.Parameters.Add("@empresa", SqlDbType.NVarChar).Value = CodigoEmpresa
                                cmbUpdate.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = numPseudofac
                                cmbUpdate.ExecuteNonQuery()

                                docRechazado = New Xml.XmlDocument
                                docRechazado.XmlResolver = Nothing
                                ' The rejected file is re-serialised from the stored text, as for
                                ' accepted files.
                                docRechazado.LoadXml(row("Fichero"))

                                ' Rejected miscellaneous invoices go to the Rechazados folder
                                ' under FacturasVariosXML.
                                If Not Directory.Exists(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                End If

                                docRechazado.Save(AppPath(True) & "FacturasVariosXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados\" & row("Nombre Fichero"))
                            End If
                        End If

                    ElseIf row("Estado") = "Rechazado" Then
                        ' Rows already marked Rechazado are only filed into the Rechazados
                        ' folder; nothing is written to the database.
                        Dim docRechazado As New Xml.XmlDocument
                        docRechazado.XmlResolver = Nothing
                        ' The text is parsed only to be saved into the folder. No field of the
                        ' rejected invoice is read.
                        docRechazado.LoadXml(row("Fichero"))

                        If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                            ' Rejected rows from the grid go to the Rechazados folder under
                            ' FacturasXML, created when it is missing.
                            Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                        End If

                        docRechazado.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados\" & row("Nombre Fichero"))

                    End If
                Next

                ' Reloading the grid shows the new Estado and incidents of each row.
                Me.CargaGrid()

                ' The completion message is shown only when the loop reaches its end. Exit Sub and
                ' the outer handler both skip it.
                MessageBox.Show("Proceso Completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Else
                ' Nothing is processed when the grid has no rows.
                MessageBox.Show("No hay ficheros para procesar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' Only the message is shown. Rows handled before the error keep their changes, and
            ' the rows after it keep their state for the next run.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
