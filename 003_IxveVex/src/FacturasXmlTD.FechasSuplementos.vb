' Handles date-range input, a spreadsheet export and a bulk transfer of regional-supplement data
' from stored invoice XML into purchase receipt rows, plus lookups of per-company billing flags.
' Two independent pairs of text box and picker keep each other in step: leaving a text box
' validates and reformats it and moves the picker, and closing a picker writes its date back into
' the text box. The transfer walks the grid's DataTable, deserializes each row's XML, resolves the
' distributor's supplier and the receipt by series and number, then writes text and amounts into
' that receipt and saves it. The flag functions read one column each and fall back to a default
' when rows, values or queries are missing.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.Xml
Imports System.Xml.Serialization
Imports CrystalDecisions.CrystalReports.Engine
Imports IxveVex.FacturacionTD

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

#Region "Funciones"

    ''' <summary>
    ''' Copies the chosen date into txtFechaDesde as dd/MM/yyyy and then moves focus to the "hasta"
    ''' text box, so the user goes straight on to the end of the range.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDesde.CloseUp
        Try
            txtFechaDesde.Text = Format(DateTime.Parse(dtDesde.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Validates the typed end date when the box loses focus. Valid text is reparsed with the
    ''' current culture, shown as dd/MM/yyyy and pushed into dtHasta. An empty box resets the picker
    ''' to the current date and time.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    ' Returns focus and selects the whole text so the next keystroke replaces the
                    ' invalid entry.
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
                End If
            Else
                dtHasta.Value = Date.Now()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Picker-to-text direction for the end date. Focusing the text box means its LostFocus handler
    ''' will later recheck the written value.
    ''' </summary>
    Private Sub dtHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtHasta.CloseUp
        Try
            txtFechaHasta.Text = Format(DateTime.Parse(dtHasta.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same validation as for txtFechaHasta, applied to the second pair (tbHasta/tpHasta). An empty
    ''' box again sets the picker to now.
    ''' </summary>
    Private Sub tbHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text <> "" Then
                If IsDate(tbHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbHasta.Text)
                    tbHasta.Text = Format(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = tbHasta.Text.Length
                End If
            Else
                tpHasta.Value = Date.Now()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Only the date part of the picker is formatted, so any time of day the picker holds is
    ''' dropped from the text.
    ''' </summary>
    Private Sub tpHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpHasta.CloseUp
        Try
            tbHasta.Text = Format(DateTime.Parse(tpHasta.Value.Date), "dd/MM/yyyy")
            tbHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Start-date counterpart of tbHasta_LostFocus. The one difference is the empty case, which
    ''' sets tpDesde to a fixed early date instead of now.
    ''' </summary>
    Private Sub tbDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDesde.LostFocus
        Try
            If tbDesde.Text <> "" Then
                If IsDate(tbDesde.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbDesde.Text)
                    tbDesde.Text = Format(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = tbDesde.Text.Length
                End If
            Else
                tpDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the picked start date into tbDesde and keeps focus on that same box, unlike
    ''' dtpFechaDesde_CloseUp, which moves on to the end box.
    ''' </summary>
    Private Sub tpDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpDesde.CloseUp
        Try
            tbDesde.Text = Format(DateTime.Parse(tpDesde.Value.Date), "dd/MM/yyyy")
            tbDesde.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when numero cannot be parsed as a Double and False when it can. For example,
    ''' "12.5" gives False and "abc" gives True. NombreFichero and CUPS are only used to label the
    ''' logged message if an exception occurs.
    ''' </summary>
    Private Function demasiadoLargo(ByVal numero As String, ByVal NombreFichero As String, ByVal CUPS As String) As Boolean
        Try
            Dim numero2 As Double
            Dim intResult As Boolean = Double.TryParse(numero, numero2)
            If intResult = True Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' When OcultarMensajesF1 is set, the error goes to the messages table with code "CE"
            ' instead of interrupting the user, and the function then reports False.
            If OcultarMensajesF1 = True Then
                GrabarTablaMensajes(ex.Message, NombreFichero, CUPS.ToString, "CE")
            Else
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Exports whatever DataTable the grid is bound to. The yyyyMMddHHmmss stamp gives each export
    ''' a distinct file name unless two exports fall in the same second.
    ''' </summary>
    Private Sub ExcelExport_Click(sender As Object, e As EventArgs) Handles ExcelExport.Click
        Try
            ExcelDataTable(gridDatos.DataSource, AppPath(True) + "ExportacionExcelFacturas_" + Format(DateTime.Parse((Now)), "yyyyMMddHHmmss") + ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the manual inventory import form modally, so this form waits until that dialog closes.
    ''' </summary>
    Private Sub ImportarInventarioManual_Click(sender As Object, e As EventArgs) Handles ImportarInventarioManual.Click
        Try
            frmImportarInventarioManual.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' For each grid row, takes the billing XML stored in the row and, if it matches an existing
    ''' purchase receipt, fills that receipt's BOE2013 columns from the repercutible concepts coded
    ''' 48 or 49, then saves the receipt.
    ''' </summary>
    Private Sub btnRecargarSuplementosTerritoriales_Click(sender As Object, e As EventArgs) Handles btnRecargarSuplementosTerritoriales.Click
        Try
            ' Any answer other than Yes cancels the whole run before any row is touched.
            If MessageBox.Show("¿Desea traspasar toda la información de los Suplementos Territoriales de los ficheros seleccionados a las facturas de peaje correspondientes?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            ' Each row has its own Try, so a failure on one file skips that file without stopping
            ' the loop. Errors caught by the outer Try of the row are swallowed without any
            ' message.
            For Each row As DataRow In gridDatos.DataSource.Rows
                Try
                    ' cliente and textoIncidencias are form-level fields overwritten per row.
                    ' cliente later selects the subscriber for the province lookup.
                    cliente = row.Item("Codigo Cliente")
                    textoIncidencias = IIf(Not IsDBNull(row.Item("TextoIncidencia")), row.Item("TextoIncidencia"), "")
                    Dim C_Fichero As New XmlHelper
                    Dim mensaje As New MensajeFacturacion
                    ' Only the first FacturaATR of each message is read below, and an XML with no
                    ' invoices makes the indexing throw, which skips the row.
                    mensaje = C_Fichero.Deserialize(New System.Xml.Serialization.XmlSerializer(New MensajeFacturacion().GetType), row.Item("Fichero"))
                    Dim serie As String
                    Dim numero As String
                    ' Splits the fiscal code into a number made of its last 20 characters and a
                    ' series made of everything before them. For a 23-character code "ABC"
                    ' followed by 20 digits, the series is "ABC". A 15-character code gives numero
                    ' = the whole code and an empty series, which becomes "E". A missing code
                    ' gives an empty numero and series "E".
                    If Not IsNothing(mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura) Then
                        numero = mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        serie = numero
                        If numero.Length > 20 Then
                            numero = numero.Substring(numero.Length - 20, 20)
                        End If
                    Else
                        numero = ""
                        serie = numero
                        If numero.Length > 20 Then
                            numero = numero.Substring(numero.Length - 20, 20)
                        End If
                    End If
                    If serie.Length > 20 Then
                        serie = serie.Substring(0, serie.Length - 20)
                    Else
                        serie = ""
                    End If
                    If serie = "" Then
                        serie = "E"
                    End If
                    Dim empresa As String
                    empresa = mensaje.Cabecera.CodigoREEEmpresaEmisora.ToString
                    Dim CUPS As String
                    CUPS = mensaje.Cabecera.CUPS.ToString

                    ' Resolves the emitting distributor's REE code to a supplier and its
                    ' MantenerFechasF1 flag. If no row matches, Rows(0) throws and the row is
                    ' silently skipped by the outer Catch.
                    Dim SqlCommand12 As New SqlCommand("SELECT proveedor,MantenerFechasF1 FROM EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                    SqlCommand12.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresa
                    SqlCommand12.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    Dim SqlDataAdapter12 As New SqlDataAdapter(SqlCommand12)
                    Dim SqlCommandBuilder12 As New SqlCommandBuilder(SqlDataAdapter12)
                    Dim DataTable12 As New DataTable
                    SqlDataAdapter12.Fill(DataTable12)
                    ' A null MantenerFechasF1 makes this conversion throw, which again skips the
                    ' row silently.
                    Dim MantenerFechas As Boolean = DataTable12.Rows(0).Item("MantenerFechasF1")
                    Dim proveedor As Integer
                    ' A null supplier cannot convert to Integer. In that case the user is told
                    ' which distributor lacks a supplier and the loop moves on to the next file.
                    Try
                        proveedor = DataTable12.Rows(0).Item("Proveedor")
                    Catch ex As Exception
                        MessageBox.Show("La distribuidora con código " + empresa + " no tiene un proveedor asociado", "Welnerio")
                        Continue For
                    End Try

                    ' Looks up the receipt by company, supplier, trimmed series and number. The
                    ' adapter's command builder supplies the UPDATE that the later Update call
                    ' uses to write the changes back.
                    Dim SqlCommand3 As New SqlCommand("Select * from ReciboGraficoCompras where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and Numero=@numero", db)
                    SqlCommand3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    SqlCommand3.Parameters.Add("@proveedor", SqlDbType.Int).Value = proveedor
                    SqlCommand3.Parameters.Add("@serie", SqlDbType.NVarChar).Value = Trim(serie)
                    SqlCommand3.Parameters.Add("@numero", SqlDbType.NVarChar).Value = numero
                    Dim SqlDataAdapter3 As New SqlDataAdapter(SqlCommand3)
                    Dim SqlCommandBuilder3 As New SqlCommandBuilder(SqlDataAdapter3)
                    Dim DataTable3 As New DataTable
                    SqlDataAdapter3.Fill(DataTable3)
                    ' Files with no matching receipt are left alone, and nothing is written for
                    ' them.
                    If DataTable3.Rows.Count = 0 Then Continue For

                    ' Errors inside concept processing show a message, but execution still reaches
                    ' the Update below, so any columns already assigned for this receipt are
                    ' saved.
                    Try
                        Dim ConceptoRepercutible() As FacturacionTD.ConceptoRepercutibleFact
                        ' Only Rows(0) of the receipt is written. If several concepts are 48 or
                        ' 49, each one overwrites the same columns, so the last such concept in
                        ' the XML wins.
                        If Not mensaje.Facturas.FacturaATR(0).ConceptoRepercutible Is Nothing Then
                            ConceptoRepercutible = mensaje.Facturas.FacturaATR(0).ConceptoRepercutible
                            For Each datoCOncepto As FacturacionTD.ConceptoRepercutibleFact In ConceptoRepercutible
                                ' The enum name is turned into a plain code by removing "Item".
                                ' Parse failures here and in the amount leave "" and 0 in place,
                                ' so a bad concept is simply not matched.
                                Dim concepto1 As String = ""
                                Dim precio1 As Double = 0
                                Try
                                    concepto1 = datoCOncepto.ConceptoRepercutible.ToString
                                    concepto1 = Replace(concepto1, "Item", "")
                                Catch ex As Exception

                                End Try
                                Try
                                    precio1 = System.Double.Parse(datoCOncepto.ImporteTotalConceptoRepercutible)
                                Catch ex As Exception

                                End Try

                                If concepto1 = "48" Or concepto1 = "49" Then

                                    ' Fetches the province name of the client's supply address.
                                    ' The left join keeps the subscriber even when no province row
                                    ' matches.
                                    Dim sqlCommand1 As New SqlCommand("Select [prov-nom] from Abonados left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.provinciasum=Tablaprovincias.[prov-cod] where Abonados.empresa=@empresa and Abonados.CodAbonado=@cliente", db)
                                    sqlCommand1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    sqlCommand1.Parameters.Add("@cliente", SqlDbType.NVarChar).Value = cliente
                                    Dim sqlDataAdapter1 As New SqlDataAdapter(sqlCommand1)
                                    Dim sqlCommandBuilder1 As New SqlCommandBuilder(sqlDataAdapter1)
                                    Dim dataTable1 As New DataTable
                                    sqlDataAdapter1.Fill(dataTable1)
                                    If dataTable1.Rows.Count = 0 Then
                                        DataTable3.Rows(0).Item("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                    Else
                                        If dataTable1(0).Item("prov-nom") IsNot Nothing Then
                                            DataTable3.Rows(0).Item("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos de la Provincia de " & dataTable1.Rows(0).Item("prov-nom") & " del año 2013"
                                        Else
                                            DataTable3.Rows(0).Item("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                        End If
                                    End If
                                    ' If Comentarios is absent, power and consumption stay at 0,
                                    ' the fraction stays "0" and the observations column is set to
                                    ' Nothing.
                                    Dim potencia As Double = 0
                                    Dim consumo As Double = 0
                                    Dim Coeficiente As String = "0"
                                    Dim Comentarios As String = Nothing
                                    If datoCOncepto.Comentarios IsNot Nothing Then
                                        Comentarios = datoCOncepto.Comentarios.ToString
                                        Dim Consumo1, Consumo2, Consumo3, Consumo4, Consumo5, Consumo6 As String
                                        Dim Coeficiente1, Coeficiente2, Coeficiente3, Coeficiente4, Coeficiente5, Coeficiente6 As String
                                        ' Comentarios is read as fixed-width fields: a 2-character
                                        ' fraction at offset 4, six 14-character values from
                                        ' offset 6 up to offset 89, and six more from offset 278.
                                        ' The last field ends at 348 + 14 = 362, which is why the
                                        ' length check is 362. Shorter text leaves every field
                                        ' empty and the fraction at "0".
                                        If Len(Comentarios) >= 362 Then
                                            Consumo1 = Comentarios.Substring(6, 14)
                                            Consumo2 = Comentarios.Substring(20, 14)
                                            Consumo3 = Comentarios.Substring(34, 14)
                                            Consumo4 = Comentarios.Substring(48, 14)
                                            Consumo5 = Comentarios.Substring(62, 14)
                                            Consumo6 = Comentarios.Substring(76, 14)

                                            Coeficiente1 = Comentarios.Substring(278, 14)
                                            Coeficiente2 = Comentarios.Substring(292, 14)
                                            Coeficiente3 = Comentarios.Substring(306, 14)
                                            Coeficiente4 = Comentarios.Substring(320, 14)
                                            Coeficiente5 = Comentarios.Substring(334, 14)
                                            Coeficiente6 = Comentarios.Substring(348, 14)
                                            Coeficiente = Comentarios.Substring(4, 2)
                                        Else
                                            Consumo1 = ""
                                            Consumo2 = ""
                                            Consumo3 = ""
                                            Consumo4 = ""
                                            Consumo5 = ""
                                            Consumo6 = ""

                                            Coeficiente1 = ""
                                            Coeficiente2 = ""
                                            Coeficiente3 = ""
                                            Coeficiente4 = ""
                                            Coeficiente5 = ""
                                            Coeficiente6 = ""

                                            Coeficiente = 0
                                        End If

                                        ' potencia becomes the largest of the non-blank first six
                                        ' fields. The comparisons convert the strings to numbers,
                                        ' so "00000000004400" counts as 4400. A non-numeric field
                                        ' throws and lands in the concept-level Catch.
                                        If Consumo1.Trim() <> "" Then
                                            potencia = Consumo1
                                        Else
                                            potencia = 0
                                        End If
                                        If Consumo2.Trim() <> "" Then
                                            If Consumo2 > potencia Then
                                                potencia = Consumo2
                                            End If
                                        End If
                                        If Consumo3.Trim() <> "" Then
                                            If Consumo3 > potencia Then
                                                potencia = Consumo3
                                            End If
                                        End If

                                        If Consumo4.Trim() <> "" Then
                                            If Consumo4 > potencia Then
                                                potencia = Consumo4
                                            End If
                                        End If

                                        If Consumo5.Trim() <> "" Then
                                            If Consumo5 > potencia Then
                                                potencia = Consumo5
                                            End If
                                        End If

                                        If Consumo6.Trim() <> "" Then
                                            If Consumo6 > potencia Then
                                                potencia = Consumo6
                                            End If

                                        End If


                                        ' The six later fields do not accumulate. Each non-blank
                                        ' one replaces consumo, so the last non-blank field
                                        ' divided by 100 is kept. For example, "00000000012345"
                                        ' gives 123.45. Integer.Parse throws if a field holds a
                                        ' value beyond Int32.
                                        If Coeficiente1.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente1) / 100
                                        End If

                                        If Coeficiente2.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente2) / 100
                                        End If

                                        If Coeficiente3.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente3) / 100
                                        End If

                                        If Coeficiente4.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente4) / 100
                                        End If

                                        If Coeficiente5.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente5) / 100
                                        End If

                                        If Coeficiente6.Trim() <> "" Then
                                            consumo = Integer.Parse(Coeficiente6) / 100
                                        End If

                                        ' The largest value is divided by 1000 for display in kW.
                                        ' With a maximum of 4400, the text reads "4.400kW".
                                        potencia = potencia / 1000

                                    End If
                                    DataTable3.Rows(0).Item("BOE2013TextoParametrosFacturacion") = "Parámetros Facturación: Del " + Format(potencia, "##0.000") + "kW y " + CStr(consumo) + " kWh."

                                    Dim fecha1 As String
                                    Dim fecha2 As String
                                    ' The two dates come from the first two entries of a choice
                                    ' array, whose element names say which entry is the start date
                                    ' and which is the end. Fewer than two entries makes the
                                    ' indexing throw.
                                    If datoCOncepto.ItemsElementName(0) = FacturacionTD.ItemsChoiceType.FechaDesde Then
                                        fecha1 = datoCOncepto.Items(0)
                                    ElseIf datoCOncepto.ItemsElementName(0) = FacturacionTD.ItemsChoiceType.FechaHasta Then
                                        fecha2 = datoCOncepto.Items(0)
                                    End If
                                    If datoCOncepto.ItemsElementName(1) = FacturacionTD.ItemsChoiceType.FechaDesde Then
                                        fecha1 = datoCOncepto.Items(1)
                                    ElseIf datoCOncepto.ItemsElementName(1) = FacturacionTD.ItemsChoiceType.FechaHasta Then
                                        fecha2 = datoCOncepto.Items(1)
                                    End If
                                    ' The dates are shifted only when the distributor does not ask
                                    ' to keep them. The start moves one day forward when EI is
                                    ' False, and the end moves one day forward when IE is True.
                                    ' DateAdd's result is stored back as text in the current
                                    ' culture's format.
                                    If MantenerFechas = False Then
                                        If EI = False Then
                                            fecha1 = DateAdd(DateInterval.Day, 1, Date.Parse(fecha1))
                                        End If
                                        If IE = True Then
                                            fecha2 = DateAdd(DateInterval.Day, 1, Date.Parse(fecha2))
                                        End If
                                    End If

                                    DataTable3.Rows(0).Item("BOE2013TextoPeriodoRegula") = "Periodo regularización: Del " + fecha1 + " al " + fecha2
                                    ' The 2-character fraction is parsed as an integer, so "03"
                                    ' appears as "3". When Comentarios was absent or short, the
                                    ' value is 0.
                                    DataTable3.Rows(0).Item("BOE2013TextoTotal") = "Cuantía Fracción " + Integer.Parse(Coeficiente).ToString
                                    ' The number of invoices is the inverse of the units. For
                                    ' example, 0.25 units gives CInt(1 / 0.25) = 4, and CInt
                                    ' rounds any non-integral result to the nearest whole number.
                                    If datoCOncepto.UnidadesConceptoRepercutible = 1 Then
                                        DataTable3.Rows(0).Item("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: 1"
                                    Else
                                        DataTable3.Rows(0).Item("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: " & CInt(1 / datoCOncepto.UnidadesConceptoRepercutible).ToString
                                    End If
                                    DataTable3.Rows(0).Item("BOE2013ImporteTotal") = precio1
                                    DataTable3.Rows(0).Item("BOE2013Fraccion") = Integer.Parse(Coeficiente)
                                    DataTable3.Rows(0).Item("BOE2013Observaciones") = Comentarios
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Welnerio")
                    End Try
                    ' Saves the receipt row even when no concept 48 or 49 was found. In that case
                    ' the row is unchanged and nothing is written.
                    SqlDataAdapter3.Update(DataTable3)
                    DataTable3.Dispose()
                Catch ex As Exception

                End Try
            Next
            ' The completion message appears even if individual rows were skipped or reported
            ' errors.
            MessageBox.Show("Proceso Completado Correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the invoice date is on or after a cutoff and the tariff's
    ''' FacturarReactiva flag is "N". Every other path, including an exception, returns True,
    ''' because Resultado is set to True at the start of the Try.
    ''' </summary>
    Public Function FacturarReactiva(ByVal Tarifa As String, ByVal Fecha As Date) As Boolean
        Dim Resultado As Boolean = False
        Try
            Resultado = True
            ' The cutoff is built from a string literal, so whether it reads as day/month or
            ' month/day depends on the current culture.
            Dim Fecha1 As Date = "07/10/2018"
            If Fecha >= Fecha1 Then
                ' First maps the XML tariff code to an internal Codigo. If no mapping exists, the
                ' result stays True.
                Dim sqlCommand As New SqlCommand("Select Codigo from TarifasAccesoCNE where empresa=@Empresa and TarifaXML=@Tarifa ", db)
                sqlCommand.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                sqlCommand.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = Tarifa
                Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                Dim dataTable As New DataTable
                sqlDataAdapter.Fill(dataTable)
                If dataTable.Rows.Count <> 0 Then
                    ' The mapped code is then used to read the flag. A missing row or a null flag
                    ' also leaves the result at True.
                    Dim sqlCommand1 As New SqlCommand("Select FacturarReactiva from TarifasML where empresa=@Empresa and TarifaML=@Tarifa ", db)
                    sqlCommand1.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    sqlCommand1.Parameters.Add("@Tarifa", SqlDbType.Int).Value = dataTable.Rows(0).Item("Codigo")
                    Dim sqlDataAdapter1 As New SqlDataAdapter(sqlCommand1)
                    Dim dataTable1 As New DataTable
                    sqlDataAdapter1.Fill(dataTable1)
                    If dataTable1.Rows.Count <> 0 Then
                        If dataTable1.Rows(0).Item("FacturarReactiva") IsNot DBNull.Value Then
                            If dataTable1.Rows(0).Item("FacturarREactiva") = "N" Then
                                Resultado = False
                            End If

                        End If
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
        Return Resultado
    End Function
    ''' <summary>
    ''' True only when the company row exists and HistoricoCierresFacturacion equals 1. A missing
    ''' row, a null value, any other value or a query error returns False.
    ''' </summary>
    Public Function HistoricoCierresFacturacion() As Boolean
        Try
            HistoricoCierresFacturacion = False
            Dim sqlCommand As New SqlCommand("Select HistoricoCierresFacturacion from Empresa where codigoempresa=@Empresa  ", db)
            sqlCommand.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            Dim dataTable As New DataTable
            sqlDataAdapter.Fill(dataTable)
            If dataTable.Rows.Count <> 0 Then
                If dataTable.Rows.Count <> 0 Then
                    If dataTable.Rows(0).Item("HistoricoCierresFacturacion") IsNot DBNull.Value Then
                        If dataTable.Rows(0).Item("HistoricoCierresFacturacion") = 1 Then
                            HistoricoCierresFacturacion = True
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            HistoricoCierresFacturacion = False
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as HistoricoCierresFacturacion, applied to the DevolucionRegularizadora column
    ''' of the company row.
    ''' </summary>
    Public Function DevolucionRegularizadora() As Boolean
        Try
            DevolucionRegularizadora = False
            Dim sqlCommand As New SqlCommand("Select DevolucionRegularizadora from Empresa where codigoempresa=@Empresa  ", db)
            sqlCommand.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            Dim dataTable As New DataTable
            sqlDataAdapter.Fill(dataTable)
            If dataTable.Rows.Count <> 0 Then
                If dataTable.Rows.Count <> 0 Then
                    If dataTable.Rows(0).Item("DevolucionRegularizadora") IsNot DBNull.Value Then
                        If dataTable.Rows(0).Item("DevolucionRegularizadora") = 1 Then
                            DevolucionRegularizadora = True
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            DevolucionRegularizadora = False
        End Try
    End Function
End Class
